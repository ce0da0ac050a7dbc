''' <summary>
''' Splash window that, when constructed, runs application startup if the app ID is not yet
''' initialised and records in AppStartupClass.AppIsQuitting whether InitApp failed. On load it
''' either cancels itself when the app is quitting, or it fills in the version text. For the manager
''' app ID it also sets the background, special-version label, module icons and days-left label from
''' CubeDoc.ModuleAppID. Clicks close it only after the caller sets allowClose.
''' </summary>
Public NotInheritable Class frm_splash

  ''' <summary>
  ''' Set from outside the form; while it is False, clicks on the form or its labels and pictures do
  ''' nothing.
  ''' </summary>
  Public allowClose As Boolean

  Public Sub New()

    InitializeComponent()

    If CubeOfficeAppCore.AppStartupClass.HasAppIDBeenInitialized() = False Then
      ' InitApp returning False marks the app as quitting, and frm_splash_Load checks that flag.
      CubeOfficeAppCore.AppStartupClass.AppIsQuitting = Not (New AppStartup).InitApp()
    End If

  End Sub

  Private Sub frm_splash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click, lbl_by.Click, _
    lbl_ver.Click, pnlMgrModules.Click, lbl_rev.Click, pbModP.Click, pbModF.Click, pbModT.Click, pbModM.Click, _
    lblDaysLeft.Click, lbl_P_L2.Click, lbl_P_L1.Click, lblSpecialVersion.Click
    If allowClose Then
      Me.Close()
      Me.Dispose()
    End If
  End Sub

  Private Sub frm_splash_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    ' Disposes on every close path, including closes that do not come from the click handler.
    Me.Dispose()
  End Sub

  Private Sub frm_splash_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    If CubeOfficeAppCore.AppStartupClass.AppIsQuitting Then
      lblSpecialVersion.Visible = False
      lbl_ver.Visible = False
      lblDaysLeft.Visible = False
      pnlMgrModules.Visible = False
      ' On a form shown with ShowDialog, setting DialogResult closes it and returns Cancel; the
      ' labels are hidden first so no version or module data appears.
      Me.DialogResult = Windows.Forms.DialogResult.Cancel
      Return
    End If

    ' Cleared first, so only manager key types 2 to 4 show a special-version text; type 1 and any
    ' other type leave it empty.
    lblSpecialVersion.Text = ""

    ' Message 69001 is used as a format string, with the version as its argument.
    lbl_ver.Text = String.Format(CubeOfficeAppCore.MsgLoaderImp.GetMsg(69001), CubeOfficeAppCore.VersionCheck.getVersion())

    ' An appID that matches neither case changes nothing beyond the version label.
    Select Case CubeDoc.ModuleAppID.appID
      Case CubeDoc.ModuleAppID.appIDEnum._cubelink_
        Me.BackgroundImage = My.Resources.Cube_Link

        pnlMgrModules.Visible = False
        lblDaysLeft.Visible = False

        Exit Select
      Case CubeDoc.ModuleAppID.appIDEnum._cubemgr_

        Me.BackgroundImage = My.Resources.Cube_manager
        pnlMgrModules.Visible = True

        'show "special version" if necessary
        Select Case CubeDoc.ModuleAppID.ManagerKeyType
          Case 1
            lblSpecialVersion.Text = ""
          Case 2
            lblSpecialVersion.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(69002)
          Case 3
            lblSpecialVersion.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(69003)
          Case 4
            lblSpecialVersion.Text = CubeOfficeAppCore.MsgLoaderImp.GetMsg(69004)
        End Select

        ' If either level is enabled, the P icon is switched on and both level labels are shown;
        ' L1 is coloured as enabled, while L2 is coloured by its own flag and is grey otherwise.
        If CubeDoc.ModuleAppID.isModuleEnabled_P_L1() Or CubeDoc.ModuleAppID.isModuleEnabled_P_L2() Then

          pbModP.Image = My.Resources.mod_p_on

          lbl_P_L1.Visible = True
          If CubeDoc.ModuleAppID.isModuleEnabled_P_L1() Or CubeDoc.ModuleAppID.isModuleEnabled_P_L2() Then
            lbl_P_L1.ForeColor = Drawing.Color.FromArgb(255, 18, 96, 152)
          Else
            lbl_P_L1.ForeColor = Drawing.Color.FromArgb(255, 192, 192, 192)
          End If

          lbl_P_L2.Visible = True
          If CubeDoc.ModuleAppID.isModuleEnabled_P_L2() Then
            lbl_P_L2.ForeColor = Drawing.Color.FromArgb(255, 18, 96, 152)
          Else
            lbl_P_L2.ForeColor = Drawing.Color.FromArgb(255, 192, 192, 192)
          End If

        Else
          lbl_P_L1.Visible = False
          lbl_P_L2.Visible = False
        End If

        ' Icons of modules that are not enabled keep whatever image they already had.
        If CubeDoc.ModuleAppID.isModuleEnabled_T() Then pbModT.Image = My.Resources.mod_t_on
        If CubeDoc.ModuleAppID.isModuleEnabled_M() Then pbModM.Image = My.Resources.mod_m_on
        If CubeDoc.ModuleAppID.isModuleEnabled_F() Then pbModF.Image = My.Resources.mod_f_on

        ' The days-left label is shown only for key types that IsAIDTypeTimeLimited reports as
        ' time-limited; message 69000 is a format string filled with ManagerDaysLeft.
        If CubeAMInterop.CubeAMImportsForCubeMgr.IsAIDTypeTimeLimited(CubeDoc.ModuleAppID.ManagerKeyType) Then
          lblDaysLeft.Visible = True
          Dim msg = CubeOfficeAppCore.MsgLoaderImp.GetMsg(69000)
          lblDaysLeft.Text = String.Format(msg, CubeDoc.ModuleAppID.ManagerDaysLeft)
        Else
          lblDaysLeft.Visible = False
        End If

        Exit Select

    End Select

  End Sub

  Private Sub btn_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
  End Sub

  Private Sub lbl_www_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
  End Sub

End Class
