' Draws a circular arc through three picked points as a three-step command, where each call parses
' one coordinate string and advances the shared step counter CmdExternalData.CmdIS.VarCmdS. The
' first two points are kept in CmdExternalData.P1Click and P2Click between calls. The third call
' solves the circle with fCAD.CerchioPer3Pti and derives a start angle and a sweep so that the arc
' passes through the second point. It then writes an undo record, appends a _cerchio_ entity to
' entGrafiche and resets to step 1.
Imports CubeOfficeAppCore.var_global
Friend Class Cmd_arc3p
  Inherits CmdBaseClass

  Public Overloads Shared Sub DisegnaArco3P(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
    Dim num_ent As Integer
    Dim UnPuntoA As New CubeDoc.Types.co3d
    Dim UnPuntoC As New CubeDoc.Types.co2d
    Dim UnDisegno As CubeDoc.Types.Disegno

    ' Raggio receives the radius from CerchioPer3Pti. ang1 becomes the start angle and ang2 the
    ' sweep, ang3 is reused as a scratch y-difference, and angMed holds the second point's angle.
    Dim Raggio, ang1, ang2, ang3, angMed As Double
    Dim SnapT As Short

    ' Each branch needs EstraiCoordinate to succeed before it stores a point and advances the
    ' step, so a failed parse leaves the step and its prompt unchanged.
    If CmdExternalData.CmdIS.VarCmdS = 1 Then
      If EstraiCoordinate(StriCmd, UnPuntoA, SnapT, 0, "") Then
        ' Step 1 only stores the first point; nothing is drawn until the third point arrives.
        CmdExternalData.P1Click = UnPuntoA
        CmdExternalData.CmdIS.VarCmdS = 2
        SetLblIstruz(AppShared.MsgLoader.GetMsg(834))
      End If
    ElseIf CmdExternalData.CmdIS.VarCmdS = 2 Then
      If EstraiCoordinate(StriCmd, UnPuntoA, SnapT, 0, "") Then
        ' Only runs when EstraiCoordinate reports SnapT = 0, relative to the previous point.
        If SnapT = 0 Then ControlloDirezione(CmdExternalData.P1Click.x, _
                                             CmdExternalData.P1Click.y, _
                                             CmdExternalData.P1Click.z, _
                                             UnPuntoA.x, _
                                             UnPuntoA.y, _
                                             UnPuntoA.z, _
                                             0)
        CmdExternalData.P2Click = UnPuntoA
        CmdExternalData.CmdIS.VarCmdS = 3
        SetLblIstruz(AppShared.MsgLoader.GetMsg(836))
      End If

    ElseIf CmdExternalData.CmdIS.VarCmdS = 3 Then
      If EstraiCoordinate(StriCmd, UnPuntoA, SnapT, 0, "") Then

        If SnapT = 0 Then ControlloDirezione(CmdExternalData.P2Click.x, _
                                             CmdExternalData.P2Click.y, _
                                             CmdExternalData.P2Click.z, _
                                             UnPuntoA.x, _
                                             UnPuntoA.y, _
                                             UnPuntoA.z, _
                                             0)

        ' Only x and y of the three points are passed, so the circle is solved in plan; UnPuntoC
        ' receives the centre and Raggio the radius.
        CmdExternalData.fCAD.CerchioPer3Pti(CmdExternalData.P1Click.x, _
                                            CmdExternalData.P1Click.y, _
                                            CmdExternalData.P2Click.x, _
                                            CmdExternalData.P2Click.y, _
                                            UnPuntoA.x, _
                                            UnPuntoA.y, _
                                            UnPuntoC.x, _
                                            UnPuntoC.y, _
                                            Raggio)

        ' A radius of zero or less skips drawing and leaves the step at 3, so another third point
        ' can be given.
        If Raggio > 0.0 Then

          ' Start angle ang1 runs from the centre to the first point. If the second point lies
          ' outside that sweep, the arc starts at the third point and takes the other side.
          ang3 = CmdExternalData.P1Click.y - UnPuntoC.y

          '***determino l'azimut
          CubeOfficeAppCore.ThpCAD.Azimut(CmdExternalData.P1Click.x - UnPuntoC.x, ang3, ang1)
          '***determino la direzione
          CubeOfficeAppCore.ThpCAD.AzimutToDirez(ang1)

          ang3 = UnPuntoA.y - UnPuntoC.y

          '***determino l'azimut
          CubeOfficeAppCore.ThpCAD.Azimut(UnPuntoA.x - UnPuntoC.x, ang3, ang2)
          '***determino la direzione
          CubeOfficeAppCore.ThpCAD.AzimutToDirez(ang2)

          ' ang2 becomes the sweep from the first point round to the third, taken relative to ang1
          ' and wrapped by adding 2π when negative.
          ang2 -= ang1

          If ang2 < 0.0 Then ang2 = (2 * System.Math.PI) + ang2

          ang3 = CmdExternalData.P2Click.y - UnPuntoC.y
          CubeOfficeAppCore.ThpCAD.Azimut(CmdExternalData.P2Click.x - UnPuntoC.x, ang3, angMed)
          CubeOfficeAppCore.ThpCAD.AzimutToDirez(angMed)
          angMed -= ang1
          If angMed < 0.0 Then angMed = (2 * System.Math.PI) + angMed
          ' angMed is the second point's offset from ang1, wrapped the same way. Example: ang1 =
          ' 0, ang2 = π/2, angMed = π; since π > π/2, ang1 becomes π/2 and ang2 becomes 3π/2.
          If angMed > ang2 Then
            ang1 += ang2
            If ang1 >= 2 * System.Math.PI Then ang1 -= 2 * System.Math.PI
            ang2 = (2 * System.Math.PI) - ang2
          End If

          ' The count is read before the new entity is added, so the undo record holds the entity
          ' count from before this arc.
          num_ent = entGrafiche.GetCount()

          CubeOfficeAppCore.var_global.ReindirFileUndo()
          ' Fields are written as a Short 1, then ThpFinCAD as a Short, then the Integer count, so
          ' anything reading this record must read them in that order.
          CubeOfficeAppCore.var_global.MemUndo.Write(1S)
          CubeOfficeAppCore.var_global.MemUndo.Write(CShort(CmdExternalData.ThpFinCAD))
          CubeOfficeAppCore.var_global.MemUndo.Write(num_ent)
          MemUndo.Close()

          num_ent += 1

          UnDisegno = entGrafiche.AddNewEntityOfType_AutoUID(CubeDoc.Types.EntityTypeEnum._cerchio_)
          ' The arc is stored in two vertices: vertex 1 is the centre at the third point's z, and
          ' vertex 2 holds the radius, start angle and sweep in its x, y and z.
          UnDisegno.SetVertexCount(2, False)
          UnDisegno.Colore = ImpostDis(1)
          UnDisegno.TipoLin = ImpostDis(2)
          UnDisegno.Spessore = ImpostDis(3)
          UnDisegno.SetVertexX(1, UnPuntoC.x) '.Vertice(1).x = UnPuntoC.x
          UnDisegno.SetVertexY(1, UnPuntoC.y) '.Vertice(1).y = UnPuntoC.y
          UnDisegno.SetVertexZ(1, UnPuntoA.z) ' .Vertice(1).z = UnPuntoA.z
          UnDisegno.SetVertexX(2, Raggio) '.Vertice(2).x = Raggio
          UnDisegno.SetVertexY(2, ang1) '.Vertice(2).y = ang1
          UnDisegno.SetVertexZ(2, ang2) '.Vertice(2).z = ang2

          UpgradeBuffer(UnDisegno)

          ' Returning to step 1 makes the next input start a new arc.
          CmdExternalData.CmdIS.VarCmdS = 1
          SetLblIstruz(AppShared.MsgLoader.GetMsg(435))

        End If

      End If
    End If

  End Sub

End Class
