''' <summary>
''' Shows a modal dialog asking whether to close Outlook, offering cancel, quit or minimize, and
''' records the choice in ActionClicked for the caller to read once Display returns. Display tags
''' the form and its controls with numeric IDs and hands the form to LabelControls before showing
''' it. The form supplies itself through Formular and its strings through GetResource, which turns
''' each ID plus the language offset into German or English text. IsLoaded reports whether the form
''' is between its Load and FormClosed events.
''' </summary>
Friend Class frmClose
    Implements PrideTor.IControlResource

    Friend Sub Display()
        Try
            ' These IDs are the base keys GetResource looks up after adding the language offset,
            ' so any newly tagged control needs matching cases there.
            Me.Tag = New PrideTor.ControlsTT.ControlDescription(2002)
            Me.cmdMinimize.Tag = New PrideTor.ControlsTT.ControlDescription(2003)
            Me.cmdQuit.Tag = New PrideTor.ControlsTT.ControlDescription(2001)
            Me.cmdCancel.Tag = New PrideTor.ControlsTT.ControlDescription(2000)
            Me.lbl.Tag = New PrideTor.ControlsTT.ControlDescription(2004)
            PrideTor.ControlsTT.LabelControls(Me, New ToolTip)
            Me.ShowDialog()
        Catch ex As Exception
            ' If setup or showing fails, the result is forced to Quit before rethrowing, so a
            ' caller catching the exception reads Quit rather than the default Cancel.
            Me.ActionClicked = OlkEvents.Application.CloseResult.Quit
            Me.Close()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Cancel stays the result when the dialog is closed without pressing a button, such as through
    ''' the title bar.
    ''' </summary>
    Public ActionClicked As OlkEvents.Application.CloseResult = OlkEvents.Application.CloseResult.Cancel

    Private Sub cmdMinimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMinimize.Click
        Try
            Me.ActionClicked = OlkEvents.Application.CloseResult.Minimize
            Me.Close()
        Catch
            PrideTor.Log.WriteErr(Err)
            MsgBox(Err.Description, MsgBoxStyle.Information)
        End Try
    End Sub

    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        Try
            Me.ActionClicked = OlkEvents.Application.CloseResult.Quit
            Me.Close()
        Catch
            PrideTor.Log.WriteErr(Err)
            MsgBox(Err.Description, MsgBoxStyle.Information)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.ActionClicked = OlkEvents.Application.CloseResult.Cancel
            Me.Close()
        Catch
            PrideTor.Log.WriteErr(Err)
            MsgBox(Err.Description, MsgBoxStyle.Information)
        End Try
    End Sub

    Friend ReadOnly Property IsLoaded As Boolean
        Get
            Return _IsLoaded
        End Get
    End Property
    Private _IsLoaded As Boolean

    Public ReadOnly Property Formular() As System.Windows.Forms.Form Implements PrideTor.IControlResource.Formular
        Get
            Return Me
        End Get
    End Property

    Public Function GetResource(ByVal Tag As Integer) As String Implements PrideTor.IControlResource.GetResource
        Dim Id As Integer
        Dim Result As String = ""

        ' Tag 0 yields an empty string. With an offset of 10000, tag 2001 becomes 12001 and
        ' returns "C&lose"; with offset 0 it returns "&Beenden". Any ID without a case also yields
        ' an empty string.
        If Tag <> 0 Then
            Id = Tag + PrideTor.Language.Offset
            Select Case Id
                Case 2000 : Result = "&Abbrechen"
                Case 2001 : Result = "&Beenden"
                Case 2002 : Result = " PrideTor OLKeeper"
                Case 2003 : Result = "&Minimieren"
                Case 2004 : Result = "Möchten Sie Outlook beenden?"
                Case 12000 : Result = "&Cancel"
                Case 12001 : Result = "C&lose"
                Case 12002 : Result = " PrideTor OLKeeper"
                Case 12003 : Result = "&Minimize"
                Case 12004 : Result = "Do you want to close Outlook?"
            End Select
        End If
        Return Result

    End Function

    Private Sub Dialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me._IsLoaded = False
    End Sub

    Private Sub Dialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me._IsLoaded = True
    End Sub


End Class
