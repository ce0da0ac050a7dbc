' Runs a WinForms activation dialog. On load it localizes its captions through MsgLoader, shows a
' serial number read through CubeAMImportsForCubeMgr, and refills the licensee fields and both
' codes from My.Settings. Two radio buttons choose between a purchase-code path and an
' activation-code path, and both handlers keep the enabled boxes and the OK caption in step with
' that choice. btnOk_Click checks the serial number and licensee data, stores the data in
' My.Settings, and runs the chosen path through the interop calls and CubeMgrProt. On the first
' failure it shows a message box and keeps the dialog open.
Imports System.Windows.Forms
Imports AppShared

Public Class Cube_mgr_activation

    ''' <summary>
    ''' The flag is kept in the public IsFirstTimeActivation field for callers to read.
    ''' showOnTaskbar decides whether the dialog gets its own taskbar button.
    ''' </summary>
    Public Sub New(ByVal isFirstTimeActivation As Boolean, ByVal showOnTaskbar As Boolean)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.IsFirstTimeActivation = isFirstTimeActivation
        ShowInTaskbar = showOnTaskbar
    End Sub

    ''' <summary>
    ''' Captions, serial number and control states are set before the saved values are loaded, so
    ''' the form is consistent even if no CheckedChanged event fires below.
    ''' </summary>
    Private Sub Cube_mgr_activation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ApplicaMessaggi()
        ShowSN()
        EnableCommands()
        AdjustProceedBtnText()
        tbPCode.Text = My.Settings.MgrRegPurchaseCode
        tbACode.Text = My.Settings.MgrRegActivationCode
        tbLicenseeName.Text = My.Settings.MgrRegName
        tbLicenseeCity.Text = My.Settings.MgrRegCity
        tbLicenseeAddress.Text = My.Settings.MgrRegAddress
        tbUserCountry.Text = My.Settings.MgrRegCountry
        tbUserEmail.Text = My.Settings.MgrRegEmail
        tbUserPhone.Text = My.Settings.MgrRegPhone

        ' The activation-code option is selected only when a saved activation code is non-blank
        ' after trimming. If this changes Checked, the CheckedChanged handler reruns
        ' EnableCommands and AdjustProceedBtnText. If it does not change Checked, the earlier
        ' direct calls have already set the state.
        rbIHaveAnACode.Checked = (tbACode.Text.Trim() <> "")
        Me.BringToFront()

    End Sub

    Private Sub ShowSN()
        ' The interop call receives a buffer of 256 spaces and its length, and the leftover
        ' padding is trimmed afterwards. A zero return is treated as failure and leaves the box
        ' empty.
        Dim tmp As String = New String(" "c, 256)
        If CubeAMInterop.CubeAMImportsForCubeMgr.abc9(tmp, 256) = 0 Then
            tmp = ""
        Else
            tmp = tmp.Trim()
        End If
        Me.tbSerialNumber.Text = tmp

    End Sub

    Private Sub EnableCommands()
        'attivo o disattivo i gruppi di controlli
        Dim thuPurchaseCode As Boolean = Me.rbIHaveAPCode.Checked
        Me.lblPCode.Enabled = thuPurchaseCode
        Me.tbPCode.Enabled = thuPurchaseCode

        Me.lblACode.Enabled = Not thuPurchaseCode
        Me.tbACode.Enabled = Not thuPurchaseCode
    End Sub

    ''' <summary>
    ''' The OK button caption follows the same option that EnableCommands reads.
    ''' </summary>
    Private Sub AdjustProceedBtnText()
        If Me.rbIHaveAPCode.Checked Then
            Me.btnOk.Text = MsgLoader.GetMsg(68516) 'MSG_ACTIVATE_NOW
        Else
            Me.btnOk.Text = MsgLoader.GetMsg(68517) 'MSG_DELAY_PRODUCT_ACTIVATION
        End If
    End Sub

    ''' <summary>
    ''' Both handlers do the same refresh, so whichever option raises the event, the controls end up
    ''' matching the purchase-code option's state.
    ''' </summary>
    Private Sub rbIHaveAPCode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbIHaveAPCode.CheckedChanged
        EnableCommands()
        AdjustProceedBtnText()
    End Sub

    Private Sub rbIHaveAnACode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbIHaveAnACode.CheckedChanged
        EnableCommands()
        AdjustProceedBtnText()
    End Sub

    Private Sub Cube_mgr_activation_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.BringToFront()
    End Sub

    Private Sub btnCopySN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopySN.Click
        ' TextBoxBase.Copy copies only the current selection, so nothing is copied when no text is
        ' selected.
        Me.tbSerialNumber.Copy()
    End Sub

    Private Sub btnPastePC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPastePC.Click
        ' Selecting everything first makes the paste replace the whole box content instead of
        ' inserting at the caret.
        Me.tbPCode.SelectAll()
        Me.tbPCode.Paste()
    End Sub

    Private Sub btnPasteACode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPasteACode.Click
        Me.tbACode.SelectAll()
        Me.tbACode.Paste()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' tmp doubles as the error flag: each later step runs only while it is still empty, so the
        ' message from the first failing check is the one shown.
        Dim tmp As String = ""
        Dim thuPCode As String

        Dim thuPurchaseCode As Boolean = Me.rbIHaveAPCode.Checked

        ' The handle from abc1 is passed to abc3 for the serial number and to abc4 on the
        ' activation-code path. It is not passed to abc11.
        Dim utAmHandle As System.IntPtr = CubeAMInterop.CubeAMImportsForCubeMgr.abc1()
        '1. Controllo l'SN
        Dim thuSN As String = Me.tbSerialNumber.Text.Trim
        If CubeAMInterop.CubeAMImportsForCubeMgr.abc3(utAmHandle, thuSN) = 0 Then
            tmp = MsgLoader.GetMsg(68518)  'If you click it right, you shouldn't see this message.
        End If

        '2. Check user data
        If tmp = "" Then
            Dim thuName As String = Me.tbLicenseeName.Text.Trim
            Dim thuCity As String = Me.tbLicenseeCity.Text.Trim
            Dim thuAddress As String = Me.tbLicenseeAddress.Text.Trim
            Dim thuCountry As String = Me.tbUserCountry.Text.Trim
            Dim thuEmail As String = Me.tbUserEmail.Text.Trim
            Dim thuPhone As String = Me.tbUserPhone.Text.Trim

            ' Lengths are checked after trimming: the name needs at least 3 characters, and city
            ' and country need at least 2 each. Address and phone are not checked.
            If tmp = "" Then
                If thuName.Length < 3 Then
                    tmp = MsgLoader.GetMsg(68519) 'Licensee name not valid
                End If
            End If

            If tmp = "" Then
                If thuCity.Length < 2 Then
                    tmp = MsgLoader.GetMsg(68520) 'Licensee city not valid
                End If
            End If

            If tmp = "" Then
                If thuCountry.Length < 2 Then
                    tmp = MsgLoader.GetMsg(68521) 'Licensee country not valid
                End If
            End If

            If ((tmp = "") And _
                ((thuEmail.Length < 5) Or InStr(thuEmail, "@") < 1 Or InStr(thuEmail, ".") < 1)) _
            Then
                tmp = MsgLoader.GetMsg(68522)  'Invalid E-mail address
            End If

            ' The untrimmed texts are stored here, and abc11 below reads the licensee data back
            ' from My.Settings, so this step must run first.
            If tmp = "" Then
                My.Settings.MgrRegName = Me.tbLicenseeName.Text
                My.Settings.MgrRegCity = Me.tbLicenseeCity.Text
                My.Settings.MgrRegAddress = Me.tbLicenseeAddress.Text
                My.Settings.MgrRegCountry = Me.tbUserCountry.Text
                My.Settings.MgrRegEmail = Me.tbUserEmail.Text
                My.Settings.MgrRegPhone = Me.tbUserPhone.Text
            End If
        End If

        '3. Access system
        If tmp = "" Then
            If thuPurchaseCode Then
                thuPCode = Me.tbPCode.Text.Trim
                If CubeAMInterop.CubeAMImportsForCubeMgr.abc10(thuPCode) = 0 Then
                    tmp = MsgLoader.GetMsg(68523)  'Codice d'acquisto non valido
                End If

                If tmp = "" Then
                    ' Buffers of 256 and 1024 spaces are passed to abc11 together with their
                    ' lengths.
                    Dim thuWorkDir As String = New String(" "c, 256)
                    Dim thuMsg As String = New String(" "c, 1024)

                    If CubeAMInterop.CubeAMImportsForCubeMgr.abc11(Version, thuPCode, thuSN, _
                                                                   My.Settings.MgrRegName, _
                                                                   "", "", My.Settings.MgrRegAddress, My.Settings.MgrRegCity, _
                                                                   My.Settings.MgrRegCountry, My.Settings.MgrRegEmail, _
                                                                   My.Settings.MgrRegPhone, thuWorkDir, _
                                                                   thuWorkDir.Length, thuMsg, thuMsg.Length) = 0 Then
                        ' The padded message buffer is trimmed. If nothing remains, a fallback
                        ' text is used, and either one is inserted into the formatted message.
                        thuMsg = thuMsg.Trim
                        If thuMsg = "" Then thuMsg = MsgLoader.GetMsg(68524) 'Codice d'acquisto rifiutato dal server licenze
                        tmp = String.Format(MsgLoader.GetMsg(68525), thuMsg) 'Licenza non concessa: {0}
                    Else
                        ' Only a return of exactly 1 counts as success. The same work-directory
                        ' buffer that was given to abc11 is passed here.
                        If CubeAMInterop.CubeAMImportsForCubeMgr.abc12(thuWorkDir) <> 1 Then
                            tmp = MsgLoader.GetMsg(68526)  'Accesso al sistema negato:\nimpossibile inizializzare in modo sicuro il sistema
                        Else
                            ' Storing the purchase code clears the saved activation code, so at
                            ' most one of the two is kept. Load uses the saved activation code to
                            ' choose the option next time.
                            My.Settings.MgrRegPurchaseCode = thuPCode
                            My.Settings.MgrRegActivationCode = ""

                            CubeMgrProt.ProtInit()
                            ' A result of 0 means success. A result of 2 adds a product-not-found
                            ' note to the generic denial message, and any other non-zero value
                            ' gives the generic message alone.
                            Dim intRet As Integer = CubeMgrProt.CheckProtCubeManager(True)
                            If intRet = 0 Then

                                Dim msgReg As String = MsgLoader.GetMsg(68529)  'Congratulations, your product was successfully registered. Now run Cube-manager again.
                                Dim msgReg2 As String = MsgLoader.GetMsg(68530) 'Congratulations!
                                MessageBox.Show(msgReg, msgReg2, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                tmp = MsgLoader.GetMsg(68526) '"Accesso al sistema negato:\nimpossibile inizializzare in modo sicuro il sistema"
                                If intRet = 2 Then
                                    tmp = tmp & " <Product not found: check ini file>"
                                End If
                            End If

                        End If
                    End If
                End If
            Else
                ' This path skips abc10 and abc11 and checks the activation code against the
                ' handle from abc1.
                Dim thuACode As String = Me.tbACode.Text.Trim

                If CubeAMInterop.CubeAMImportsForCubeMgr.abc4(utAmHandle, thuACode) = 0 Then
                    tmp = MsgLoader.GetMsg(68527)  'Codice d'attivazione non valido
                End If
                If tmp = "" Then
                    ' Here abc12 receives the activation code itself, where the purchase-code path
                    ' passes the work-directory buffer. Again only a return of 1 counts as
                    ' success.
                    If CubeAMInterop.CubeAMImportsForCubeMgr.abc12(thuACode) <> 1 Then
                        tmp = MsgLoader.GetMsg(68526)  'Accesso al sistema negato:\nimpossibile inizializzare in modo sicuro il sistema
                    Else
                        ' This mirrors the purchase-code path: the saved purchase code is cleared,
                        ' so only the activation code is kept.
                        My.Settings.MgrRegPurchaseCode = ""
                        My.Settings.MgrRegActivationCode = thuACode

                        ' call the PROT
                        CubeMgrProt.ProtInit()
                        Dim intRet As Integer = CubeMgrProt.CheckProtCubeManager(True)
                        If intRet = 0 Then

                            Dim msgReg As String = MsgLoader.GetMsg(68529)  'Congratulations, your product was successfully registered. Now run Cube-manager again.
                            Dim msgReg2 As String = MsgLoader.GetMsg(68530) 'Congratulations!
                            MessageBox.Show(msgReg, msgReg2, MessageBoxButtons.OK, MessageBoxIcon.Information)

                        Else
                            tmp = MsgLoader.GetMsg(68526) '"Accesso al sistema negato:\nimpossibile inizializzare in modo sicuro il sistema"
                            If intRet = 2 Then
                                tmp = tmp & " <Product not found: check ini file>"
                            End If
                        End If

                    End If
                End If
            End If
        End If

        ' Setting DialogResult back to None means a modal dialog does not close on this click, so
        ' the user can correct the input after reading the message.
        If tmp <> "" Then
            Me.DialogResult = DialogResult.None
            'messaggio:
            Dim msg2 As String = MsgLoader.GetMsg(68528) ' "Activation"
            MessageBox.Show(tmp, msg2, MessageBoxButtons.OK)
        End If
    End Sub

    ''' <summary>
    ''' Every caption is looked up by message ID. The OK button is not set here, because
    ''' AdjustProceedBtnText sets its caption from the selected option.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        '"Activation"
        Me.Text = MsgLoader.GetMsg(68500)

        '"SERIAL NUMBER"
        Me.lblSerialNumber.Text = MsgLoader.GetMsg(68501)

        '"I have a purchase code:"
        Me.rbIHaveAPCode.Text = MsgLoader.GetMsg(68502)

        '"Enter Purchase Code"
        Me.lblPCode.Text = MsgLoader.GetMsg(68503)

        '"I Have an activation code:"
        Me.rbIHaveAnACode.Text = MsgLoader.GetMsg(68504)

        '"Enter Activation Code"
        Me.lblACode.Text = MsgLoader.GetMsg(68505)

        '"Licensee's data"
        Me.gbLicenseeData.Text = MsgLoader.GetMsg(68506)
        '"Company/Name and Surname"
        Me.lblUserName.Text = MsgLoader.GetMsg(68507)

        '"City"
        Me.lblUserCity.Text = MsgLoader.GetMsg(68508)

        '"Address"
        Me.lblUserAddress.Text = MsgLoader.GetMsg(68509)

        '"Country"
        Me.lblUserCountry.Text = MsgLoader.GetMsg(68510)

        '"E-mail address"
        Me.lblUserEmail.Text = MsgLoader.GetMsg(68511)
        '"Phone Number"
        Me.lblUserPhone.Text = MsgLoader.GetMsg(68512)

        '"(1) Internet connection required"
        Me.lblInternetRequired.Text = MsgLoader.GetMsg(68513)

        '"(2) Required field"
        Me.lblMandatoryField.Text = MsgLoader.GetMsg(68514)

        '"Cancel"
        Me.btnCancel.Text = MsgLoader.GetMsg(68515)

        '"Copy"
        Me.btnCopySN.Text = MsgLoader.GetMsg(68531)
        '"Paste"
        Me.btnPastePC.Text = MsgLoader.GetMsg(68532)
        ' Both paste buttons share the same caption ID.
        Me.btnPasteACode.Text = MsgLoader.GetMsg(68532)

    End Sub

#Region "COMANDI E PROPRIETA' PUBBLICHE"

    Public IsFirstTimeActivation As Boolean
    ''' <summary>
    ''' This shared value is passed as the first argument of abc11.
    ''' </summary>
    Private Shared Version As UShort = 4

#End Region

End Class
