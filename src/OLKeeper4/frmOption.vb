' Options dialog for choosing what happens when the Close button or the window's cross is clicked:
' minimize the window, ask, or quit. Display tags each control with a numeric text id and passes
' the form to LabelControls. It preselects the option buttons from ThisApp.Settings, disables
' editing when the settings are read-only, and shows the form modally. GetResource turns an id
' plus PrideTor.Language.Offset into German text (2000 range) or English text (12000 range). OK
' copies the checked buttons back into the settings, writes them and records that OK was used.
Imports OLKeeper4.PrideTor.ControlsTT

Friend Class frmOption
    Implements PrideTor.IControlResource
    ''' <summary>
    ''' Stays False unless SaveData finished in cmdOK_Click, so after ShowDialog returns the caller
    ''' can tell a save from a cancel.
    ''' </summary>
    Private _OKClicked As Boolean
    Private _IsLoaded As Boolean

#Region "Public-only members and functions"
    Friend Sub Display()
        Try
            '--- Resource is handled by form
            Tag = New ControlDescription(2002)

            cmdOK.Tag = New ControlDescription(2000)
            cmdCancel.Tag = New ControlDescription(2001)

            gb0.Tag = New ControlDescription(2005)
            gb1.Tag = New ControlDescription(2006)

            ' Buttons ending in 0 belong to the CloseButton setting and those ending in 1 to
            ' CrossButton, so each pair shares one caption id.
            optMinimize0.Tag = New ControlDescription(2007)
            optMinimize1.Tag = New ControlDescription(2007)
            optAsk0.Tag = New ControlDescription(2008)
            optAsk1.Tag = New ControlDescription(2008)
            optQuit0.Tag = New ControlDescription(2009)
            optQuit1.Tag = New ControlDescription(2009)

            LabelControls(Me, New System.Windows.Forms.ToolTip)

            Select Case ThisApp.Settings.CloseButton
                Case ThisApp.Settings.ClickResult.Minimize : optMinimize0.Checked = True
                Case ThisApp.Settings.ClickResult.Prompt : optAsk0.Checked = True
                Case ThisApp.Settings.ClickResult.Close : optQuit0.Checked = True
                ' Any unknown stored value falls back to asking, so each group starts with one
                ' button checked.
                Case Else : optAsk0.Checked = True
            End Select

            Select Case ThisApp.Settings.CrossButton
                Case ThisApp.Settings.ClickResult.Minimize : optMinimize1.Checked = True
                Case ThisApp.Settings.ClickResult.Prompt : optAsk1.Checked = True
                Case ThisApp.Settings.ClickResult.Close : optQuit1.Checked = True
                Case Else : optAsk1.Checked = True
            End Select

            ' This runs after the buttons are set, so a read-only user still sees the stored
            ' choice but cannot change it.
            EnableControls()
            Me.ShowDialog()
        Catch ex As Exception
            ' On any error the form is closed and the exception is passed on to the caller.
            Me.Close()
            Throw
        End Try
    End Sub

    Private Sub EnableControls()
        Try
            ' Only direct children are looped over, but disabling a group box also disables the
            ' option buttons inside it.
            Dim e As Boolean = Not (ThisApp.Settings.IsReadOnly)
            Dim Ctrl As System.Windows.Forms.Control

            For Each Ctrl In Controls
                Ctrl.Enabled = e
            Next

            '--- Keep Cancel enabled
            cmdCancel.Enabled = True

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' If neither Minimize nor Ask is checked in a group, Close is stored, so every save writes a
    ''' defined value for both settings before Write persists them.
    ''' </summary>
    Private Sub SaveData()

        Select Case True
            Case optMinimize0.Checked : ThisApp.Settings.CloseButton = ThisApp.Settings.ClickResult.Minimize
            Case optAsk0.Checked : ThisApp.Settings.CloseButton = ThisApp.Settings.ClickResult.Prompt
            Case Else : ThisApp.Settings.CloseButton = ThisApp.Settings.ClickResult.Close
        End Select

        Select Case True
            Case optMinimize1.Checked : ThisApp.Settings.CrossButton = ThisApp.Settings.ClickResult.Minimize
            Case optAsk1.Checked : ThisApp.Settings.CrossButton = ThisApp.Settings.ClickResult.Prompt
            Case Else : ThisApp.Settings.CrossButton = ThisApp.Settings.ClickResult.Close
        End Select

        ThisApp.Settings.Write()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try

            ' If SaveData throws, _OKClicked stays False and the form stays open, while the error
            ' is logged and shown.
            SaveData()
            _OKClicked = True
            Me.Close()

        Catch ex As Exception
            PrideTor.Log.WriteErr(Err)
            MsgBox(Err.Description, MsgBoxStyle.Information)

        End Try
    End Sub

    ''' <summary>
    ''' True only between the form's Load and FormClosed events.
    ''' </summary>
    Friend ReadOnly Property IsLoaded() As Boolean
        Get
            '--- Flag is set by Dialog_Load and Dialog_FormClosed
            Return _IsLoaded
        End Get
    End Property

    '--- To tell if the form was closed via OK button or via X or Cancel
    Friend ReadOnly Property OKClicked() As Boolean
        Get
            Return _OKClicked
        End Get
    End Property
#End Region

    ' *****************************************************************
    ' IControlResource implementation
    ' *****************************************************************
    Public ReadOnly Property Formular() As System.Windows.Forms.Form Implements PrideTor.IControlResource.Formular
        Get
            ' The form hands itself back as the target for labelling.
            Return Me
        End Get
    End Property

    Public Function GetResource(ByVal Tag As Integer) As String Implements PrideTor.IControlResource.GetResource
        Dim Id As Integer = 0, Result As String = ""

        ' The integer is treated as a Boolean, so id 0 returns an empty string. For example, 2007
        ' with an offset of 0 gives "Fenster minimieren", and with an offset of 10000 gives 12007,
        ' "Minimize window". Ids not listed also return "".
        If Tag Then
            Id = Tag + PrideTor.Language.Offset
            Select Case Id
                Case 2000 : Result = "&OK"
                Case 2001 : Result = "Abbrechen"
                Case 2002 : Result = " PrideTor OLKeeper - Optionen"
                Case 2005 : Result = "Bei Klick auf Beenden"
                Case 2006 : Result = "Bei Klick aufs Kreuz oben rechts"
                Case 2007 : Result = "Fenster minimieren"
                Case 2008 : Result = "Nachfragen"
                Case 2009 : Result = "Outlook beenden"
                Case 12000 : Result = "&OK"
                Case 12001 : Result = "Cancel"
                Case 12002 : Result = " PrideTor OLKeeper - Options"
                Case 12005 : Result = "When clicking the Close button"
                Case 12006 : Result = "When clicking the upper right cross"
                Case 12007 : Result = "Minimize window"
                Case 12008 : Result = "Ask"
                Case 12009 : Result = "Close Outlook"
            End Select
        End If
        Return Result
    End Function
    ' *****************************************************************

#Region "Events"

    Private Sub Dialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        _IsLoaded = False
    End Sub

    Private Sub Dialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        _IsLoaded = True
    End Sub
#End Region

End Class
