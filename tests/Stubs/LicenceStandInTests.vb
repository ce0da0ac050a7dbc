Imports Xunit

Namespace Stubs
    Public Class LicenceStandInTests

        <Fact>
        Public Sub ProtectionCheckAlwaysRefuses()
            CubeMgrProt.ProtInit()
            Assert.NotEqual(0, CubeMgrProt.CheckProtCubeManager(False))
            Assert.NotEqual(0, CubeMgrProt.CheckProtCubeManager(True))
        End Sub

        <Fact>
        Public Sub LicenceServerRefusesEveryCode()
            Dim h As IntPtr = CubeAMInterop.CubeAMImportsForCubeMgr.abc1()
            Assert.Equal(0, CubeAMInterop.CubeAMImportsForCubeMgr.abc3(h, "SN"))
            Assert.Equal(0, CubeAMInterop.CubeAMImportsForCubeMgr.abc4(h, "ACODE"))
            Assert.Equal(0, CubeAMInterop.CubeAMImportsForCubeMgr.abc10("PCODE"))
            Assert.Equal(0, CubeAMInterop.CubeAMImportsForCubeMgr.abc11(4, "PCODE", "SN", "Nome", "", "", "Via", "Citta", "IT", "a@b.it", "1", "", 0, "", 0))
            Assert.Equal(0, CubeAMInterop.CubeAMImportsForCubeMgr.abc12("ACODE"))
        End Sub

        ' rito.36 compares the answer with the first line of the activation file: no file matches,
        ' not an empty one and not one holding the answer itself.
        <Fact>
        Public Sub ActivationAnswerMatchesNoFile()
            Dim domanda As String = "", risposta As String = ""
            ActivationCube.globalVariables_ActivationCube.ComponeDomanda(domanda, risposta)
            Assert.NotEqual("", domanda)
            Dim f As String = IO.Path.GetTempFileName()
            For Each contenuto As String In {"", risposta, risposta & vbCrLf}
                IO.File.WriteAllText(f, contenuto)
                Using sr As New IO.StreamReader(f)
                    Assert.False(risposta = sr.ReadLine())
                End Using
            Next
            IO.File.Delete(f)
        End Sub

    End Class
End Namespace
