' Builds the Recent entries of the ribbon orb menu from the fifteen stored settings LavRec1
' through LavRec15, and handles the hover and click events of those entries. CostruisciMenuRecenti
' clears the dropdown, adds a heading separator, then adds one button per slot whose value is not
' the "[vuoto]" marker. Each button is labelled with its slot number and the last 50 characters of
' the path, and it shows the full path in its tooltip. The popup and click handlers take no
' reference to the button; each reads its own slot from My.Settings again when the event fires.
' Rebuilding is the only step that refreshes the labels, so CostruisciMenuRecenti must be run
' again after the slots change.
Imports CubeOfficeAppCore
Imports CubeOffice.PuntiGPS
Imports CubeOffice.CaratteristichePuntiGPS
Imports CubeOffice.ConversioneCoordinate
Imports GestioneDB
Imports System.IO

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Menu Recenti"

    ''' <summary>
    ''' Rebuilds the whole Recent dropdown from scratch on every call, so calling it repeatedly
    ''' never stacks duplicate entries. The fifteen blocks below are identical except for the slot
    ''' number, the setting read and the pair of handlers bound. A maintainer changing the label or
    ''' tooltip rule must edit every block the same way. The buttons are added in slot order, so the
    ''' dropdown always lists slot 1 nearest the separator and slot 15 last.
    ''' </summary>
    Private Sub CostruisciMenuRecenti()
        '##############################################################################
        'Reimposta ed aggiorna le voci del menu RECENTI in base a quest'ultime se ve ne stanno di già memorizzate
        'Elimina tutte le voci
        RibbonOrbMenuItemRecenti.DropDownItems.Clear()
        ' Both variables are declared once and overwritten by every slot block, so no value
        ' carries from one slot to the next.
        Dim path_final, etichetta As String

        ' The separator is added before any slot button, so it heads the list even when every slot
        ' is empty and no buttons follow it.
        Dim toolSeparator As New Windows.Forms.RibbonSeparator()
        ' The heading text comes from message 424 of the message loader rather than a fixed
        ' string.
        toolSeparator.Text = MsgLoaderImp.GetMsg(424)
        RibbonOrbMenuItemRecenti.DropDownItems.Add(toolSeparator)

        ' Slot 1 is read straight from the user settings at build time.
        path_final = My.Settings.LavRec1
        ' A slot equal to "[vuoto]" gets no button. Later slots keep their own numbers, so with
        ' only slots 1 and 3 filled the menu shows "1-" and "3-" with no "2-".
        If path_final <> "[vuoto]" Then
            ' Each slot gets a new button because each must carry its own tooltip and its own pair
            ' of slot-specific handlers.
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            ' Paths longer than 50 characters are cut from the left, so the label keeps the end of
            ' the path, where the file name sits.
            If path_final.Length > 50 Then
                ' For a 60-character path, Substring(60 - 50) starts at index 10 and keeps the
                ' last 50 characters. The label is then "1-" plus those 50 characters, 52 in all.
                etichetta = "1-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                ' A path of 50 characters or fewer is kept whole. A path of exactly 50 characters
                ' also lands here, because the test is strictly greater than 50.
                etichetta = "1-" & path_final
                toolRecenti.Text = etichetta
            End If
            ' Every recent entry shares the same small icon from the project resources.
            toolRecenti.SmallImage = My.Resources.cube_linksx
            ' The tooltip title is message 1356 followed by a space and the slot number, for
            ' example the message text plus " 1".
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 1"
            ' The tooltip always carries the full path, so the part removed from a long label can
            ' still be read on hover.
            toolRecenti.ToolTip = path_final

            ' The handlers are bound by slot rather than given the path. The path they use is
            ' whatever LavRec1 holds when the event fires, not the value read here.
            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti1_Click
            ' Hovering the button raises ToolTipPopUp, which leads to MostraAnteprima for this
            ' slot.
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti1_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

        ' Slot 2 follows the same pattern as slot 1, with the prefix "2-" and the handlers for
        ' slot 2.
        path_final = My.Settings.LavRec2
        If path_final <> "[vuoto]" Then
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            ' The 50-character cut applies to the path only; the prefix is added after it, so the
            ' label length is the prefix length plus at most 50.
            If path_final.Length > 50 Then
                etichetta = "2-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                etichetta = "2-" & path_final
                toolRecenti.Text = etichetta
            End If
            toolRecenti.SmallImage = My.Resources.cube_linksx
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 2"
            toolRecenti.ToolTip = path_final

            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti2_Click
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti2_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

        ' Slot 3, same rules.
        path_final = My.Settings.LavRec3
        If path_final <> "[vuoto]" Then
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            If path_final.Length > 50 Then
                etichetta = "3-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                etichetta = "3-" & path_final
                toolRecenti.Text = etichetta
            End If
            toolRecenti.SmallImage = My.Resources.cube_linksx
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 3"
            toolRecenti.ToolTip = path_final

            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti3_Click
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti3_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

        ' Slot 4, same rules.
        path_final = My.Settings.LavRec4
        If path_final <> "[vuoto]" Then
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            If path_final.Length > 50 Then
                etichetta = "4-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                etichetta = "4-" & path_final
                toolRecenti.Text = etichetta
            End If
            toolRecenti.SmallImage = My.Resources.cube_linksx
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 4"
            toolRecenti.ToolTip = path_final

            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti4_Click
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti4_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

        ' Slot 5, same rules.
        path_final = My.Settings.LavRec5
        If path_final <> "[vuoto]" Then
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            If path_final.Length > 50 Then
                etichetta = "5-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                etichetta = "5-" & path_final
                toolRecenti.Text = etichetta
            End If
            toolRecenti.SmallImage = My.Resources.cube_linksx
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 5"
            toolRecenti.ToolTip = path_final

            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti5_Click
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti5_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

        ' Slot 6, same rules.
        path_final = My.Settings.LavRec6
        If path_final <> "[vuoto]" Then
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            If path_final.Length > 50 Then
                etichetta = "6-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                etichetta = "6-" & path_final
                toolRecenti.Text = etichetta
            End If
            toolRecenti.SmallImage = My.Resources.cube_linksx
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 6"
            toolRecenti.ToolTip = path_final

            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti6_Click
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti6_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

        ' Slot 7, same rules.
        path_final = My.Settings.LavRec7
        If path_final <> "[vuoto]" Then
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            If path_final.Length > 50 Then
                etichetta = "7-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                etichetta = "7-" & path_final
                toolRecenti.Text = etichetta
            End If
            toolRecenti.SmallImage = My.Resources.cube_linksx
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 7"
            toolRecenti.ToolTip = path_final

            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti7_Click
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti7_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

        ' Slot 8, same rules.
        path_final = My.Settings.LavRec8
        If path_final <> "[vuoto]" Then
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            If path_final.Length > 50 Then
                etichetta = "8-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                etichetta = "8-" & path_final
                toolRecenti.Text = etichetta
            End If
            toolRecenti.SmallImage = My.Resources.cube_linksx
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 8"
            toolRecenti.ToolTip = path_final

            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti8_Click
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti8_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

        ' Slot 9 is the last slot with a one-digit prefix.
        path_final = My.Settings.LavRec9
        If path_final <> "[vuoto]" Then
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            If path_final.Length > 50 Then
                etichetta = "9-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                etichetta = "9-" & path_final
                toolRecenti.Text = etichetta
            End If
            toolRecenti.SmallImage = My.Resources.cube_linksx
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 9"
            toolRecenti.ToolTip = path_final

            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti9_Click
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti9_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

        ' From slot 10 on, the prefix has two digits.
        path_final = My.Settings.LavRec10
        If path_final <> "[vuoto]" Then
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            If path_final.Length > 50 Then
                ' The "10-" prefix is one character longer than the earlier ones, so a truncated
                ' label here is 53 characters: 3 for the prefix plus 50 from the path.
                etichetta = "10-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                etichetta = "10-" & path_final
                toolRecenti.Text = etichetta
            End If
            toolRecenti.SmallImage = My.Resources.cube_linksx
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 10"
            toolRecenti.ToolTip = path_final

            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti10_Click
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti10_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

        ' Slot 11, same rules as slot 10.
        path_final = My.Settings.LavRec11
        If path_final <> "[vuoto]" Then
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            If path_final.Length > 50 Then
                etichetta = "11-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                etichetta = "11-" & path_final
                toolRecenti.Text = etichetta
            End If
            toolRecenti.SmallImage = My.Resources.cube_linksx
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 11"
            toolRecenti.ToolTip = path_final

            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti11_Click
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti11_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

        ' Slot 12, same rules.
        path_final = My.Settings.LavRec12
        If path_final <> "[vuoto]" Then
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            If path_final.Length > 50 Then
                etichetta = "12-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                etichetta = "12-" & path_final
                toolRecenti.Text = etichetta
            End If
            toolRecenti.SmallImage = My.Resources.cube_linksx
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 12"
            toolRecenti.ToolTip = path_final

            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti12_Click
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti12_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

        ' Slot 13, same rules.
        path_final = My.Settings.LavRec13
        If path_final <> "[vuoto]" Then
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            If path_final.Length > 50 Then
                etichetta = "13-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                etichetta = "13-" & path_final
                toolRecenti.Text = etichetta
            End If
            toolRecenti.SmallImage = My.Resources.cube_linksx
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 13"
            toolRecenti.ToolTip = path_final

            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti13_Click
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti13_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

        ' Slot 14, same rules.
        path_final = My.Settings.LavRec14
        If path_final <> "[vuoto]" Then
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            If path_final.Length > 50 Then
                etichetta = "14-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                etichetta = "14-" & path_final
                toolRecenti.Text = etichetta
            End If
            toolRecenti.SmallImage = My.Resources.cube_linksx
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 14"
            toolRecenti.ToolTip = path_final

            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti14_Click
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti14_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

        ' Slot 15 is the last slot read, so the dropdown holds at most fifteen buttons after the
        ' separator.
        path_final = My.Settings.LavRec15
        If path_final <> "[vuoto]" Then
            Dim toolRecenti As New System.Windows.Forms.RibbonButton()
            If path_final.Length > 50 Then
                ' A truncated label here is "15-" plus the last 50 characters of the path.
                etichetta = "15-" & path_final.Substring(path_final.Length - 50)
                toolRecenti.Text = etichetta
            Else
                etichetta = "15-" & path_final
                toolRecenti.Text = etichetta
            End If
            toolRecenti.SmallImage = My.Resources.cube_linksx
            toolRecenti.ToolTipTitle = MsgLoaderImp.GetMsg(1356) + " 15"
            toolRecenti.ToolTip = path_final

            AddHandler toolRecenti.Click, AddressOf ToolStripMenuRecenti15_Click
            AddHandler toolRecenti.ToolTipPopUp, AddressOf ToolStripMenuRecenti15_popup
            RibbonOrbMenuItemRecenti.DropDownItems.Add(toolRecenti)
        End If

    End Sub

    ''' <summary>
    ''' Runs when the slot 1 tooltip pops up. It takes no parameters, and Visual Basic's relaxed
    ''' delegate conversion lets AddHandler attach it to an event that does pass arguments. It reads
    ''' LavRec1 afresh and hands it to MostraAnteprima with True.
    ''' </summary>
    Private Sub ToolStripMenuRecenti1_popup()
        Dim path As String
        path = My.Settings.LavRec1
        MostraAnteprima(path, True)
    End Sub
    ''' <summary>
    ''' Hover handler for slot 2, built the same way as the one for slot 1.
    ''' </summary>
    Private Sub ToolStripMenuRecenti2_popup()
        Dim path As String
        path = My.Settings.LavRec2
        MostraAnteprima(path, True)
    End Sub
    ''' <summary>
    ''' Hover handler for slot 3.
    ''' </summary>
    Private Sub ToolStripMenuRecenti3_popup()
        Dim path As String
        path = My.Settings.LavRec3
        MostraAnteprima(path, True)
    End Sub
    ''' <summary>
    ''' Hover handler for slot 4.
    ''' </summary>
    Private Sub ToolStripMenuRecenti4_popup()
        Dim path As String
        path = My.Settings.LavRec4
        MostraAnteprima(path, True)
    End Sub
    ''' <summary>
    ''' Hover handler for slot 5.
    ''' </summary>
    Private Sub ToolStripMenuRecenti5_popup()
        Dim path As String
        path = My.Settings.LavRec5
        MostraAnteprima(path, True)
    End Sub
    ''' <summary>
    ''' Hover handler for slot 6.
    ''' </summary>
    Private Sub ToolStripMenuRecenti6_popup()
        Dim path As String
        path = My.Settings.LavRec6
        MostraAnteprima(path, True)
    End Sub
    ''' <summary>
    ''' Hover handler for slot 7.
    ''' </summary>
    Private Sub ToolStripMenuRecenti7_popup()
        Dim path As String
        path = My.Settings.LavRec7
        MostraAnteprima(path, True)
    End Sub
    ''' <summary>
    ''' Hover handler for slot 8.
    ''' </summary>
    Private Sub ToolStripMenuRecenti8_popup()
        Dim path As String
        path = My.Settings.LavRec8
        MostraAnteprima(path, True)
    End Sub
    ''' <summary>
    ''' Hover handler for slot 9.
    ''' </summary>
    Private Sub ToolStripMenuRecenti9_popup()
        Dim path As String
        path = My.Settings.LavRec9
        MostraAnteprima(path, True)
    End Sub
    ''' <summary>
    ''' Hover handler for slot 10.
    ''' </summary>
    Private Sub ToolStripMenuRecenti10_popup()
        Dim path As String
        path = My.Settings.LavRec10
        MostraAnteprima(path, True)
    End Sub
    ''' <summary>
    ''' Hover handler for slot 11.
    ''' </summary>
    Private Sub ToolStripMenuRecenti11_popup()
        Dim path As String
        path = My.Settings.LavRec11
        MostraAnteprima(path, True)
    End Sub
    ''' <summary>
    ''' Hover handler for slot 12.
    ''' </summary>
    Private Sub ToolStripMenuRecenti12_popup()
        Dim path As String
        path = My.Settings.LavRec12
        MostraAnteprima(path, True)
    End Sub
    ''' <summary>
    ''' Hover handler for slot 13.
    ''' </summary>
    Private Sub ToolStripMenuRecenti13_popup()
        Dim path As String
        path = My.Settings.LavRec13
        MostraAnteprima(path, True)
    End Sub
    ''' <summary>
    ''' Hover handler for slot 14.
    ''' </summary>
    Private Sub ToolStripMenuRecenti14_popup()
        Dim path As String
        path = My.Settings.LavRec14
        MostraAnteprima(path, True)
    End Sub
    ''' <summary>
    ''' Hover handler for slot 15, the last slot bound in CostruisciMenuRecenti.
    ''' </summary>
    Private Sub ToolStripMenuRecenti15_popup()
        Dim path As String
        path = My.Settings.LavRec15
        MostraAnteprima(path, True)
    End Sub


    ''' <summary>
    ''' Like the hover handler, it takes no parameters and relies on relaxed delegate conversion. It
    ''' opens the slot's path through ApriFileRecente, either at once or only after the user agrees.
    ''' </summary>
    Private Sub ToolStripMenuRecenti1_Click()
        '###############################################################
        'Apertura primo file recente
        Dim path As String
        ' The path is read when the click happens, so it matches the current setting even if the
        ' label was built from an older value.
        path = My.Settings.LavRec1
        ' When Salvato is True, nothing is pending and the recent file opens without a prompt.
        If Salvato Then
            ApriFileRecente(path)
        Else
            Dim risposta As DialogResult
            ' With unsaved work, a Yes/No question built from messages 499 and 500 decides whether
            ' to go on.
            risposta = MessageBox.Show(MsgLoaderImp.GetMsg(499), MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' Answering No returns at once, leaving the current work and the settings untouched.
            If risposta = Windows.Forms.DialogResult.No Then Exit Sub
            ' Answering Yes opens the recent file without saving first; this method makes no save
            ' call of its own.
            ApriFileRecente(path)
        End If
    End Sub

    ''' <summary>
    ''' Slot 2 click follows the same rules as slot 1: open at once when Salvato is True, otherwise
    ''' ask first.
    ''' </summary>
    Private Sub ToolStripMenuRecenti2_Click()
        '###############################################################
        'Apertura secondo file recente
        Dim path As String
        ' LavRec2 is read at click time, not taken from the button.
        path = My.Settings.LavRec2
        If Salvato Then
            ApriFileRecente(path)
        Else
            Dim risposta As DialogResult
            risposta = MessageBox.Show(MsgLoaderImp.GetMsg(499), MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If risposta = Windows.Forms.DialogResult.No Then Exit Sub
            ApriFileRecente(path)
        End If
    End Sub

    ''' <summary>
    ''' Slot 3 click, same confirm-then-open rule.
    ''' </summary>
    Private Sub ToolStripMenuRecenti3_Click()
        '###############################################################
        'Apertura terzo file recente
        Dim path As String
        path = My.Settings.LavRec3
        If Salvato Then
            ApriFileRecente(path)
        Else
            Dim risposta As DialogResult
            risposta = MessageBox.Show(MsgLoaderImp.GetMsg(499), MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If risposta = Windows.Forms.DialogResult.No Then Exit Sub
            ApriFileRecente(path)
        End If
    End Sub

    ''' <summary>
    ''' Slot 4 click, same rule.
    ''' </summary>
    Private Sub ToolStripMenuRecenti4_Click()
        '###############################################################
        'Apertura quarto file recente
        Dim path As String
        path = My.Settings.LavRec4
        If Salvato Then
            ApriFileRecente(path)
        Else
            Dim risposta As DialogResult
            risposta = MessageBox.Show(MsgLoaderImp.GetMsg(499), MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If risposta = Windows.Forms.DialogResult.No Then Exit Sub
            ApriFileRecente(path)
        End If
    End Sub

    ''' <summary>
    ''' Slot 5 click, same rule.
    ''' </summary>
    Private Sub ToolStripMenuRecenti5_Click()
        '###############################################################
        'Apertura quinto file recente
        Dim path As String
        path = My.Settings.LavRec5
        If Salvato Then
            ApriFileRecente(path)
        Else
            Dim risposta As DialogResult
            risposta = MessageBox.Show(MsgLoaderImp.GetMsg(499), MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If risposta = Windows.Forms.DialogResult.No Then Exit Sub
            ApriFileRecente(path)
        End If
    End Sub

    ''' <summary>
    ''' Slot 6 click, same rule.
    ''' </summary>
    Private Sub ToolStripMenuRecenti6_Click()
        '###############################################################
        'Apertura sesto file recente
        Dim path As String
        path = My.Settings.LavRec6
        If Salvato Then
            ApriFileRecente(path)
        Else
            Dim risposta As DialogResult
            risposta = MessageBox.Show(MsgLoaderImp.GetMsg(499), MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If risposta = Windows.Forms.DialogResult.No Then Exit Sub
            ApriFileRecente(path)
        End If
    End Sub


    ''' <summary>
    ''' Slot 7 click, same rule.
    ''' </summary>
    Private Sub ToolStripMenuRecenti7_Click()
        '###############################################################
        'Apertura settimo file recente
        Dim path As String
        path = My.Settings.LavRec7
        If Salvato Then
            ApriFileRecente(path)
        Else
            Dim risposta As DialogResult
            risposta = MessageBox.Show(MsgLoaderImp.GetMsg(499), MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If risposta = Windows.Forms.DialogResult.No Then Exit Sub
            ApriFileRecente(path)
        End If
    End Sub

    ''' <summary>
    ''' Slot 8 click, same rule.
    ''' </summary>
    Private Sub ToolStripMenuRecenti8_Click()
        '###############################################################
        'Apertura ottavo file recente
        Dim path As String
        path = My.Settings.LavRec8
        If Salvato Then
            ApriFileRecente(path)
        Else
            Dim risposta As DialogResult
            risposta = MessageBox.Show(MsgLoaderImp.GetMsg(499), MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If risposta = Windows.Forms.DialogResult.No Then Exit Sub
            ApriFileRecente(path)
        End If
    End Sub

    ''' <summary>
    ''' Slot 9 click, same rule. Only the setting it reads, LavRec9, differs from the handlers
    ''' above.
    ''' </summary>
    Private Sub ToolStripMenuRecenti9_Click()
        '###############################################################
        'Apertura nono file recente
        Dim path As String
        path = My.Settings.LavRec9
        If Salvato Then
            ApriFileRecente(path)
        Else
            Dim risposta As DialogResult
            risposta = MessageBox.Show(MsgLoaderImp.GetMsg(499), MsgLoaderImp.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' As in every click handler here, No leaves the current work open and Yes hands the
            ' path to ApriFileRecente.
            If risposta = Windows.Forms.DialogResult.No Then Exit Sub
            ApriFileRecente(path)
        End If
    End Sub

#End Region

End Class
