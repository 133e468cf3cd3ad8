' Wraps one Outlook explorer window for the add-in, passing its Activate and Deactivate events to
' a ThisApp.Explorer built in the constructor. Through IOutlookWindow it exposes the name and
' default message class of the window's current folder. Explorers.Add creates each instance and
' stores it under its key. When Outlook closes the window, the Close handler removes the wrapper
' from that collection, which disposes it, and releases the whole add-in if this was the last
' explorer.
Imports Outlook = Microsoft.Office.Interop.Outlook

Partial Class PrideTorOutlook
    Class Explorer
        Implements System.IDisposable
        Implements PrideTor.IOutlookWindow

        ''' <summary>
        ''' Declared WithEvents, so setting this field hooks the Activate, Close and Deactivate
        ''' handlers below, and clearing it in Dispose unhooks them.
        ''' </summary>
        Private WithEvents m_MsExplorer As Outlook.Explorer

        Friend Sub New(ByVal MsExplorer As Outlook.Explorer, ByVal sKey As String)
            MyBase.New()
            ' Stored before the Try, so the wrapper still gets its key and is added to the
            ' collection even if building the ThisApp.Explorer throws.
            m_Key = sKey
            Try
                m_MsExplorer = MsExplorer
                ' Assigned after m_MsExplorer, so the wrapper handed to ThisApp.Explorer already
                ' holds the Outlook window.
                _VbExplorer = New ThisApp.Explorer(Me)
            Catch objException As System.Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        ''' <summary>
        ''' The disposing flag is not read, so explicit disposal and any other call path release the
        ''' same references.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposed Then
                Try
                    If _VbExplorer IsNot Nothing Then _VbExplorer.Close()
                    _VbExplorer = Nothing
                    m_MsExplorer = Nothing
                Catch objException As System.Exception
                    PrideTor.Log.WriteErr(Err)
                End Try
            End If
            ' Set outside both the If and the Try, so a second Dispose does nothing, even when the
            ' first one's cleanup threw.
            Me.disposed = True
        End Sub

#Region " IDisposable Support "
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        Friend ReadOnly Property MsExplorer() As Outlook.Explorer
            Get
                Return m_MsExplorer
            End Get
        End Property

        Public ReadOnly Property MsWindow() As Object Implements PrideTor.IOutlookWindow.MsWindow
            Get
                Return m_MsExplorer
            End Get
        End Property

        ''' <summary>
        ''' Always False, because this wrapper stands for a folder (explorer) window rather than an
        ''' item window.
        ''' </summary>
        Public ReadOnly Property IsInspector() As Boolean Implements PrideTor.IOutlookWindow.IsInspector
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Returns "" when there is no current folder, when it is not an Outlook.Folder, or after
        ''' Dispose has cleared the window, because every exception is swallowed.
        ''' </summary>
        Public ReadOnly Property Caption() As String Implements PrideTor.IOutlookWindow.Caption
            Get
                Dim sCaption As String = ""
                Try
                    Dim oFolder As Outlook.Folder
                    oFolder = CType(MsExplorer.CurrentFolder, Outlook.Folder)
                    sCaption = oFolder.Name
                Catch objException As System.Exception
                End Try
                Return sCaption
            End Get
        End Property

        ''' <summary>
        ''' Same fallback to "" as Caption; for a mail folder this is typically "IPM.Note".
        ''' </summary>
        Public ReadOnly Property MsgClass() As String Implements PrideTor.IOutlookWindow.MsgClass
            Get
                Dim sMsgClass As String = ""
                Try
                    Dim oFolder As Outlook.Folder
                    oFolder = CType(MsExplorer.CurrentFolder, Outlook.Folder)
                    sMsgClass = oFolder.DefaultMessageClass
                Catch objException As System.Exception
                End Try
                Return sMsgClass
            End Get
        End Property

        Friend ReadOnly Property Key() As String
            Get
                Return m_Key
            End Get
        End Property

        Private _VbExplorer As ThisApp.Explorer
        Private m_Key As String = ""
        ''' <summary>
        ''' True until the first Activate has been forwarded, so ThisApp.Explorer can tell the first
        ''' activation apart from later ones.
        ''' </summary>
        Private _FirstActivation As Boolean = True

        Private Sub MsExplorer_Activate() Handles m_MsExplorer.Activate
            Try
                _VbExplorer.Activate(_FirstActivation)
                ' Cleared only after Activate returns normally; if it throws, the next activation
                ' is again reported as the first.
                _FirstActivation = False
            Catch objException As System.Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        Private Sub MsExplorer_Close() Handles m_MsExplorer.Close
            Try
                ' This disposes the wrapper and clears m_MsExplorer, so the rest of this
                ' handler reads Outlook through PrideTor.Outlook instead.
                PrideTorOutlook.Explorers.Remove(m_Key)
                Dim oOutlook As Outlook.Application = PrideTor.Outlook.MsOutlook
                If Not oOutlook Is Nothing Then
                    Dim oExplorers As Outlook.Explorers = oOutlook.Explorers
                    ' The add-in is released when this is the last explorer; Outlook still
                    ' counts it while its Close event runs.
                    If Not oExplorers Is Nothing AndAlso oExplorers.Count = 1 Then
                        ' With two windows open, closing one sees Count 2 and keeps the add-in
                        ' loaded; closing the remaining one sees Count 1 and releases it.
                        PrideTorOutlook.Application.Release()
                    End If
                End If
            Catch objException As System.Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        Private Sub MsExplorer_Deactivate() Handles m_MsExplorer.Deactivate
            Try
                _VbExplorer.Deactivate()
            Catch objException As System.Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        ''' <summary>
        ''' Protected so that a subclass overriding Dispose(Boolean) can check it.
        ''' </summary>
        Protected disposed As Boolean = False

    End Class

End Class
