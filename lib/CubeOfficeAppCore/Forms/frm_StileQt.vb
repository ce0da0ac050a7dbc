Namespace CubeOfficeAppCore

    ' Dimension style: rito fills the controls, reads them back after OK and takes
    ' var_global.Annulla as the cancel.
    Public Class frm_StileQt
        Inherits Form

        ''' <summary>
        ''' The caller reads and writes these public controls directly; the form copies nothing in
        ''' or out on its own.
        ''' </summary>
        Public txt_offset1 As New TextBox, txt_offset2 As New TextBox, txt_DimSimb As New TextBox, txt_DimFont As New TextBox
        Public txt_Prefix As New TextBox, txt_Suffix As New TextBox
        Public ListFont As ComboBox = Lista(True, FontFamily.Families.Select(Function(ff) CObj(ff.Name)).ToArray())
        Public ListPosiz As ComboBox = Lista(False, "Sopra la linea", "Sulla linea", "Sotto la linea")
        Public ListPrecDec As ComboBox = Lista(False, Numeri(0, 8))
        ''' <summary>
        ''' The caller goes by the selected index, so the order of the items here is the order of
        ''' the values.
        ''' </summary>
        Public ListSimboli As ComboBox = Lista(False, "Nessuno", "Freccia", "Tratto obliquo", "Punto")
        Public ListSopprimi As ComboBox = Lista(False, "Nessuna", "Prima linea di estensione", "Seconda linea di estensione", "Entrambe")
        ''' <summary>
        ''' Each radio button is a separate field, so the chosen elevation symbol is found by
        ''' checking which one is set.
        ''' </summary>
        Public OpSimbAlti0 As New RadioButton, OpSimbAlti1 As New RadioButton, OpSimbAlti2 As New RadioButton
        Public OpSimbAlti3 As New RadioButton, OpSimbAlti4 As New RadioButton
        Public TxtDimSimbAltim As New TextBox

        Public Sub New()
            Dim t = Tabella(Me, "Stile di quotatura")
            Riga(t, "Distanza linee di estensione", txt_offset1)
            Riga(t, "Prolungamento linee di estensione", txt_offset2)
            Riga(t, "Dimensione simbolo", txt_DimSimb)
            Riga(t, "Simbolo", ListSimboli)
            Riga(t, "Altezza testo", txt_DimFont)
            Riga(t, "Carattere", ListFont)
            Riga(t, "Posizione testo", ListPosiz)
            Riga(t, "Decimali", ListPrecDec)
            Riga(t, "Sopprimi", ListSopprimi)
            Riga(t, "Prefisso", txt_Prefix)
            Riga(t, "Suffisso", txt_Suffix)
            Opzione(t, OpSimbAlti0, "Quote altimetriche: nessun simbolo")
            Opzione(t, OpSimbAlti1, "Quote altimetriche: triangolo")
            Opzione(t, OpSimbAlti2, "Quote altimetriche: triangolo pieno")
            Opzione(t, OpSimbAlti3, "Quote altimetriche: croce")
            Opzione(t, OpSimbAlti4, "Quote altimetriche: cerchio")
            Riga(t, "Dimensione simbolo quote altimetriche", TxtDimSimbAltim)
            ' No closing handler: after OK the values stay in the controls for the caller to read.
            OkAnnulla(Me, t, True)
        End Sub

    End Class

End Namespace
