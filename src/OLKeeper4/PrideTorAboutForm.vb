' Shows a modal About dialog with a product line, licence text and localized control captions.
' Display tags each control with a numeric resource id, then calls
' PrideTor.ControlsTT.LabelControls. GetResource turns those ids into German or English text by
' adding the language offset. Clicking the image opens the web shop through CallInternet.
Partial Friend Class PrideTorAboutForm

    Implements PrideTor.IControlResource

#Region " Functions: Display "

    ' ---------------------------------------------------
    ' Display mit Eula aus Ressourcen
    ' ---------------------------------------------------
    Friend Sub Display()

        ' Holds the format pattern first and is then overwritten with the formatted product line.
        Dim MyProductName As String

        Try

            ' Steuerelement-Tags setzen für Steuerelemente in Windows-Form frmPrideTorAbout
            Tag = New PrideTor.ControlsTT.ControlDescription(2000, 0, ThisApp.DisplayName)
            ' The id numbers here must match the base cases in GetResource; an id without a case
            ' resolves to an empty string.
            cmdClose.Tag = New PrideTor.ControlsTT.ControlDescription(2002)
            lblEula.Tag = New PrideTor.ControlsTT.ControlDescription(2001)
            lblLegal.Tag = New PrideTor.ControlsTT.ControlDescription(2003)

            ' Attribut Tooltiptext für Steuerelemente in Windows-Formular "frmAbout" setzen
            PrideTor.ControlsTT.LabelControls(Me, New ToolTip)

            ' Formatvorlage für Produktname
            MyProductName = "{0} ({1}) {2}"

            ' Versionsinfo via PrideTor setzen
            MyProductName = String.Format(MyProductName, ThisApp.DisplayName, PrideTor.App.GetVersion(True, True), PrideTor.App.GetBitness())
            ' The pattern puts the display name first, then the version text from GetVersion in
            ' parentheses, then the bitness string.
            lblProductName.Text = MyProductName

            ' Eula aus Ressourcen übernehmen
            Me.txtEula.Text = GetEula()

            ' Eula in Textbox anzeigen
            Me.txtEula.SelectionStart = 0
            ' With the caret at the start and nothing selected, the licence is shown from its
            ' first line without highlighted text.
            Me.txtEula.SelectionLength = 0

            ' Display
            Me.ShowDialog()

        Catch ex As Exception
            ' Errors while building or showing the dialog are shown to the user but not logged.
            MsgBox(ex.Message, MsgBoxStyle.Information, Nothing)
        End Try

    End Sub


#End Region

#Region " Callbacks: Helper "

    ' ---------------------------------------------------
    ' Call Internet: Aufruf WebShop
    ' ---------------------------------------------------
    Private Sub CallInternet()

        Try
            ' Any failure to open the site is reported in a message box rather than raised to the
            ' click handlers.
            PrideTor.Process.OpenWebsite(ThisApp.WebShop)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Nothing)
        End Try

    End Sub

    ' ---------------------------------------------------
    ' Eula aus Ressourcen übernehmen
    ' ---------------------------------------------------
    Private Function GetEula() As String

        ' Offset 0 selects the German licence; any other offset falls back to the English one.
        Try
            ' The license text follows the language offset.
            Return If(PrideTor.Language.Offset = 0, My.Resources.eula_de, My.Resources.eula_en)
        Catch ex As Exception
            PrideTor.Log.WriteErr(Err)
        End Try

        ' Reached only after a logged failure, so the licence box is left empty.
        Return ""

    End Function

#End Region

#Region " Callbacks: Toolbar Buttons "

    ' ---------------------------------------------------
    ' Beenden
    ' ---------------------------------------------------
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Try
            ' Closing the form ends the ShowDialog call in Display.
            Me.Close()
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region " Interface IControlResource "


    ' ---------------------------------------------------
    ' Formular zurückgeben
    ' ---------------------------------------------------
    Public ReadOnly Property Formular() As System.Windows.Forms.Form Implements PrideTor.IControlResource.Formular
        Get
            ' Returns the form itself so the resource interface can reach its controls.
            Return Me

        End Get
    End Property

    ' ---------------------------------------------------
    ' Function GetResource
    ' ---------------------------------------------------
    Public Function GetResource(ByVal Tag As Integer) As String Implements PrideTor.IControlResource.GetResource

        Dim Id As Integer = 0
        Dim Result As String = ""

        ' A tag of 0 means no resource, and the result stays an empty string.
        If Not Tag = 0 Then

            ' Offset addieren DE / US
            Id = Tag + PrideTor.Language.Offset


            ' The ids show the layout: German texts at 2000 to 2003 and English at 12000 to 12003.
            ' For example, tag 2001 with offset 10000 gives id 12001, "Software License Terms",
            ' and the same tag with offset 0 gives the German title.
            Select Case Id

                Case 2000
                    ' The {0} placeholder is left in the returned text; GetResource does not fill
                    ' it.
                    Result = " Info zu {0}"
                Case 2001
                    Result = "Software-Lizenzbestimmungen"
                Case 2002
                    Result = "&OK"
                Case 2003
                    Result = "Achtung: Dieses Computerprogramm ist durch Urheberrechtsgesetze und internationale Verträge geschützt. Unerlaubte Vervielfältigung dieses Programms oder von Programmteilen wird zivil- und strafrechtlich bis zur gesetzlichen Höchstgrenze verfolgt."

                Case 12000
                    Result = " About {0}"
                Case 12001
                    Result = "Software License Terms"
                Case 12002
                    Result = "&OK"
                Case 12003
                    Result = "Warning: This computer program is protected by copyright law and international treaties. Unauthorized reproduction or distribution of this program, or any portion of it, may result in severe civil and criminal penalties, and will be prosecuted to the maximum extent possible under the law."

            End Select

        End If

        ' Any id outside the listed cases, such as one built from an unknown offset, returns an
        ' empty string.
        Return Result

    End Function

#End Region

#Region " Control Events "

    ' Callback für WebsShop 
    Private Sub img_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles img.Click
        Try
            ' CallInternet already shows its own errors, so this handler only absorbs anything
            ' that escapes it.
            CallInternet()
        Catch ex As Exception
        End Try

    End Sub

    ' Callback für WebsShop 
    Private Sub lblInternet_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Uses the same web shop route as the image click.
            CallInternet()
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
