' Connects the add-in to an Outlook host. It stores the host application and MAPI namespace, reads
' settings and checks the license. It wraps each Outlook explorer and, when enabled, each
' inspector in an object that passes Activate, Deactivate and Close on to the add-in's ThisApp
' classes. Startup either finishes at once or waits for ThisApp.StartupHandler to raise
' CompleteStartup. Each wrapper takes a key from the shared GetNextKey counter and registers under
' that key in ActiveWindow, whose collections keep windows in activation order so the last entry
' is the current window. Closing a window disposes its wrapper, and closing the last explorer runs
' Application.Release, which tears the add-in down and forces a garbage collection.
Option Explicit On

Imports MsOutlook = Microsoft.Office.Interop.Outlook
Imports Office = Microsoft.Office.Core

''' <summary>
''' Holds the nested host-integration classes; its only own state is the key counter shared by
''' explorer and inspector wrappers.
''' </summary>
Friend Class PrideTorOutlook
    ''' <summary>
    ''' Last key handed out. It starts at 0, so the first key is "1". One counter serves both
    ''' explorers and inspectors, which is what lets ActiveWindow._All store both kinds under their
    ''' keys without a duplicate-key error from Collection.Add.
    ''' </summary>
    Private Shared m_Key As Integer

    ''' <summary>
    ''' Increments the shared counter and returns the new value as text, so three calls give "1",
    ''' "2" and "3". A key is used up even when no wrapper is stored for it, so the stored keys can
    ''' have gaps.
    ''' </summary>
    Friend Shared Function GetNextKey() As String
        m_Key += 1
        Return m_Key.ToString
    End Function

#Region "Friend Class Application"
    '#######################################################################
    Friend Class Application
        '### Startup Event Definition
        '----------------------------
        Private Shared WithEvents StartupHandler As ThisApp.StartupHandler = Nothing

        '######################################################################
        '### Startup event is called from the Outlook host
        '######################################################################
        Friend Shared Sub Startup(ByVal Host As MsOutlook.Application)

            ' The host and its MAPI namespace are stored first because the rest of startup,
            ' including CompleteStartup and the window wrappers, reads them back from
            ' PrideTor.Outlook.
            PrideTor.Outlook.MsOutlook = Host
            PrideTor.Outlook.MsSession = Host.GetNamespace("mapi")
            ' Records the language of the host's user interface, as opposed to its help or install
            ' language.
            PrideTor.Language.LangId = Host.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI)

            '=== Initialize the settings
            Try
                ' A failure to read settings is only logged and startup goes on, so later code
                ' runs with whatever settings state Read left behind.
                ThisApp.Settings.Read()
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try

            '=== Handle Async Startup events
            If ThisApp.AsyncStartupDelay > 0 Then
                ' With a positive delay the rest of startup is deferred. The handler is kept in a
                ' WithEvents field so that its CompleteStartup event reaches the CompleteStartup
                ' method below, which carries the Handles clause.
                StartupHandler = New ThisApp.StartupHandler
            Else
                ' With a delay of zero or less, the same completion routine runs inline before
                ' Startup returns.
                CompleteStartup()
            End If

        End Sub

        ''' <summary>
        ''' Runs either directly from Startup or when the deferred handler raises its event. The
        ''' order matters: license first, then the explorer and inspector wrappers, whose
        ''' constructors already create the ThisApp window objects, and only then
        ''' ThisApp.Application.Init. Application code therefore starts with the existing windows
        ''' already registered in ActiveWindow.
        ''' </summary>
        Private Shared Sub CompleteStartup() Handles StartupHandler.CompleteStartup
            ' Clearing the WithEvents field detaches the handler's event, so a second
            ' CompleteStartup from the same handler cannot run this routine again.
            StartupHandler = Nothing

            '=== Initialize License
            Try
                ' License errors are logged and do not stop window tracking or application init
                ' from running.
                PrideTorLicense.License.Init()
                PrideTorLicense.License.Verify(False, False, True)
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try

            '=== Just to prevent Interops
            Dim MsOutlook As MsOutlook.Application = PrideTor.Outlook.MsOutlook

            '=== Explorers
            Explorers.Init(MsOutlook.Explorers)
            '=== Inspectors, only if the application uses them
            If ThisApp.UseInspector = True Then
                ' When inspectors are not used, no NewInspector handler is attached, and
                ' ActiveWindow never holds inspectors.
                Inspectors.Init(MsOutlook.Inspectors)
            End If

            '=== Application Init
            Try
                ' Exceptions from application init are logged, so the add-in stays loaded with its
                ' window wrappers in place.
                ThisApp.Application.Init()
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try

        End Sub

        '######################################################################
        '### Release cleans up the application and the add-in
        '### when the add-in is disconnected or the last explorer is closed.
        '######################################################################
        Friend Shared Sub Release(Optional ByVal RemoveMode As Extensibility.ext_DisconnectMode = Extensibility.ext_DisconnectMode.ext_dm_HostShutdown)
            ' Called by the host on disconnect, and by an explorer's Close handler once the host
            ' reports no explorers left.
            Try
                ' The unloading flag is set before application cleanup, so code reached during
                ' ThisApp.Application.Release can see that the add-in is going away.
                PrideTor.Outlook.UnloadingAddin = True
                ThisApp.Application.Release()

            Catch
                ' Errors from application cleanup are logged; the Finally block still logs off and
                ' drops the host references either way.
                PrideTor.Log.WriteErr(Err)
            Finally
                '=== Logoff from Simple Mapi
                PrideTor.Dimdo.LogOff(True)

                ' The stored session and application references are cleared, and a full collection
                ' then waits for finalizers. This lets the runtime finalize COM wrappers that no
                ' longer have .NET references, so the add-in does not keep host objects alive.
                PrideTor.Outlook.MsSession = Nothing
                PrideTor.Outlook.MsOutlook = Nothing
                GC.Collect()
                GC.WaitForPendingFinalizers()
            End Try

        End Sub

    End Class
#End Region

#Region "Friend Class ActiveWindow"
    '#######################################################################
    Friend Class ActiveWindow
        ''' <summary>
        ''' All tracked window wrappers, explorers and inspectors together, keyed by wrapper key.
        ''' Add removes an entry and appends it again, so the order is by last activation and the
        ''' final item is the current window.
        ''' </summary>
        Private Shared _All As New Collection
        ''' <summary>
        ''' The same ordering for explorer wrappers only. Its last item is the most recently
        ''' activated explorer even if an inspector was activated after it.
        ''' </summary>
        Private Shared _VbExplorer As New Collection
        ''' <summary>
        ''' The same ordering for inspector wrappers only.
        ''' </summary>
        Private Shared _VbInspector As New Collection

        '==========================================================
        '=== MsExplorer
        '==========================================================
        Friend Shared ReadOnly Property MsExplorer() As MsOutlook.Explorer
            Get
                ' Returns Nothing when no explorer is registered or reading the wrapper fails,
                ' since errors are swallowed.
                Dim wnd As MsOutlook.Explorer = Nothing
                Try
                    Dim obj As Explorer
                    obj = VbExplorer
                    If obj IsNot Nothing Then
                        wnd = obj.MsExplorer
                    End If
                Catch
                End Try
                Return wnd
            End Get
        End Property

        '==========================================================
        '=== VbExplorer
        '==========================================================
        Friend Shared ReadOnly Property VbExplorer() As Explorer
            Get
                Dim obj As Explorer = Nothing
                Try
                    Dim Count As Integer = _VbExplorer.Count
                    If Count > 0 Then
                        ' VB Collection is one-based, so Item(Count) is the last, most recently
                        ' added entry.
                        obj = CType(_VbExplorer.Item(Count), Explorer)
                    End If
                Catch
                End Try
                Return obj
            End Get
        End Property

        '==========================================================
        '=== MsInspector
        '==========================================================
        Friend Shared ReadOnly Property MsInspector() As MsOutlook.Inspector
            Get
                ' Host inspector of the most recently activated inspector wrapper, or Nothing when
                ' none is tracked.
                Dim wnd As MsOutlook.Inspector = Nothing
                Try
                    Dim obj As Inspector
                    obj = VbInspector
                    If obj IsNot Nothing Then
                        wnd = obj.MsInspector
                    End If
                Catch
                End Try
                Return wnd
            End Get
        End Property

        '==========================================================
        '=== VbInspector
        '==========================================================
        Friend Shared ReadOnly Property VbInspector() As Inspector
            Get
                Dim obj As Inspector = Nothing
                Try
                    Dim Count As Integer = _VbInspector.Count
                    If Count > 0 Then
                        obj = CType(_VbInspector.Item(Count), Inspector)
                    End If
                Catch
                End Try
                Return obj
            End Get
        End Property

        '==========================================================
        '=== MsWindow
        '==========================================================
        Friend Shared ReadOnly Property MsWindow() As Object
            Get
                ' Host window of the current entry, either an Outlook explorer or inspector, so it
                ' is typed as Object.
                Dim wnd As Object = Nothing
                Try
                    Dim obj As PrideTor.IOutlookWindow
                    obj = VbWindow
                    If obj IsNot Nothing Then
                        wnd = obj.MsWindow
                    End If
                Catch
                End Try
                Return wnd
            End Get
        End Property

        '==========================================================
        '=== VbWindow
        '==========================================================
        Friend Shared ReadOnly Property VbWindow() As PrideTor.IOutlookWindow
            Get
                Dim obj As PrideTor.IOutlookWindow = Nothing
                Try
                    Dim Count As Integer = _All.Count
                    If Count > 0 Then
                        ' Last entry of _All. Example: activate explorer "1", then inspector "2",
                        ' then explorer "1" again; _All becomes "2","1", so this returns explorer
                        ' "1".
                        obj = CType(_All.Item(Count), PrideTor.IOutlookWindow)
                    End If
                Catch
                End Try
                Return obj
            End Get
        End Property

        '==========================================================
        '=== PreviousMsWindow
        '==========================================================
        Friend Shared ReadOnly Property PreviousMsWindow() As Object
            Get
                ' Host window of the entry activated before the current one, or Nothing.
                Dim wnd As Object = Nothing
                Try
                    Dim obj As PrideTor.IOutlookWindow
                    obj = PreviousVbWindow
                    If obj IsNot Nothing Then
                        wnd = obj.MsWindow
                    End If
                Catch
                End Try
                Return wnd
            End Get
        End Property

        '==========================================================
        '=== PreviousVbWindow
        '==========================================================
        Friend Shared ReadOnly Property PreviousVbWindow() As PrideTor.IOutlookWindow
            Get
                Dim obj As PrideTor.IOutlookWindow = Nothing
                Try
                    Dim Count As Integer = _All.Count
                    ' Needs at least two entries. With the sequence above, Count - 1 is position
                    ' 1, the inspector "2".
                    If Count > 1 Then
                        obj = CType(_All.Item(Count - 1), PrideTor.IOutlookWindow)
                    End If
                Catch
                End Try
                Return obj
            End Get
        End Property

        '==========================================================
        '=== ListCount
        '==========================================================
        Friend Shared ReadOnly Property ListCount() As Integer
            Get
                Return _All.Count
            End Get
        End Property

        '==========================================================
        '=== ListItemVb
        '==========================================================
        Friend Shared ReadOnly Property ListItemVb(ByVal Index As Integer) As PrideTor.IOutlookWindow
            Get
                Dim obj As PrideTor.IOutlookWindow = Nothing
                ' The index is one-based, and an Index above the count returns Nothing instead of
                ' raising.
                If _All.Count >= Index Then
                    obj = CType(_All.Item(Index), PrideTor.IOutlookWindow)
                End If
                Return obj
            End Get
        End Property

        '==========================================================
        '=== Add
        '==========================================================
        Friend Shared Sub Add(ByVal obj As PrideTor.IOutlookWindow)
            ' Called from wrapper constructors and Activate handlers. Removing first turns Add
            ' into "move to end", because Collection.Add raises on a duplicate key.
            Try
                If obj Is Nothing Then Exit Sub
                Remove(obj)
                Dim strKey As String = ""
                ' Only Explorer and Inspector are told apart here; any other IOutlookWindow fails
                ' the Inspector cast, and that error is logged.
                If TypeOf obj Is Explorer Then
                    strKey = CType(obj, Explorer).Key
                    _VbExplorer.Add(obj, strKey)
                Else
                    strKey = CType(obj, Inspector).Key
                    _VbInspector.Add(obj, strKey)
                End If
                ' The same key goes into _All, which depends on GetNextKey giving distinct keys
                ' across both wrapper types.
                _All.Add(obj, strKey)

            Catch
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        '==========================================================
        '=== Remove
        '==========================================================
        Friend Shared Sub Remove(ByVal obj As PrideTor.IOutlookWindow)
            ' Called both when a wrapper is re-added and when it is disposed. The Contains checks
            ' are needed because Collection.Remove raises for an unknown key; with them, removing
            ' a wrapper that is not registered does nothing.
            If obj Is Nothing Then Exit Sub
            Try
                Dim strKey As String = ""
                If TypeOf obj Is Explorer Then
                    strKey = CType(obj, Explorer).Key
                    If _VbExplorer.Contains(strKey) = True Then
                        _VbExplorer.Remove(strKey)
                    End If
                Else
                    strKey = CType(obj, Inspector).Key
                    If _VbInspector.Contains(strKey) = True Then
                        _VbInspector.Remove(strKey)
                    End If
                End If
                If _All.Contains(strKey) = True Then
                    _All.Remove(strKey)
                End If

            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

    End Class
#End Region

#Region "Friend Class Explorers, Explorer"
    '#######################################################################
    Friend Class Explorers
        ''' <summary>
        ''' Host explorer collection, held WithEvents so that NewExplorer is handled once Init has
        ''' assigned it.
        ''' </summary>
        Private Shared WithEvents _MsExplorers As MsOutlook.Explorers
        ''' <summary>
        ''' Wrappers keyed by their own key, so an explorer's Close handler can find and dispose its
        ''' wrapper.
        ''' </summary>
        Private Shared _coll As New Collection

        ''' <summary>
        ''' Called from CompleteStartup. It wraps the explorers that already exist, then relies on
        ''' NewExplorer for later ones. An explorer that fails to wrap is logged, and the loop
        ''' continues with the next one.
        ''' </summary>
        Friend Shared Sub Init(ByVal MsExplorers As MsOutlook.Explorers)
            Try
                _MsExplorers = MsExplorers
                If _MsExplorers.Count > 0 Then
                    Dim Explorer As MsOutlook.Explorer
                    For Each Explorer In _MsExplorers
                        Try
                            Add(Explorer)
                        Catch ex As Exception
                            PrideTor.Log.WriteErr(Err)
                        End Try
                    Next
                End If
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        '==========================================================
        '=== Add
        '==========================================================
        Private Shared Sub Add(ByVal MsExplorer As MsOutlook.Explorer)
            ' Each wrapper gets a fresh key. Its constructor registers it in ActiveWindow and
            ' builds the ThisApp.Explorer before the wrapper is stored here.
            Dim strkey As String = GetNextKey()
            Dim obj As New Explorer(MsExplorer, strkey)
            _coll.Add(obj, obj.Key)
        End Sub

        '==========================================================
        '=== Count
        '==========================================================
        Friend Shared ReadOnly Property Count() As Integer
            Get
                Return _coll.Count
            End Get
        End Property

        '==========================================================
        '=== Item (Key as String or Index)
        '==========================================================
        Friend Shared ReadOnly Property Item(ByVal key As Object) As Explorer
            Get
                ' A String is looked up as a key and an Integer as a one-based position. Any other
                ' key type, for example a Long, falls through and returns Nothing.
                If TypeOf key Is String Then
                    If _coll.Contains(CStr(key)) = True Then
                        Return CType(_coll.Item(key), Explorer)
                    End If
                ElseIf TypeOf key Is Integer Then
                    ' An Integer position above the count returns Nothing instead of raising.
                    If _coll.Count >= key Then
                        Return CType(_coll.Item(key), Explorer)
                    End If
                End If
                Return Nothing
            End Get
        End Property

        '==========================================================
        '=== Remove
        '==========================================================
        Friend Shared Sub Remove(ByVal key As Object)
            ' The wrapper is disposed before it leaves the collection, so it closes its
            ' ThisApp.Explorer and leaves ActiveWindow first. An unknown key does nothing.
            Try
                Dim obj As Explorer = Item(key)
                If obj IsNot Nothing Then
                    obj.Dispose()
                    _coll.Remove(key)
                End If
            Catch
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        ''' <summary>
        ''' Raised by the host when a new explorer window opens; the window is wrapped and tracked
        ''' exactly like those found by Init.
        ''' </summary>
        Private Shared Sub MsExplorers_NewExplorer(ByVal Explorer As MsOutlook.Explorer) Handles _MsExplorers.NewExplorer
            Try
                Add(Explorer)
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

    End Class

    '#############################################################################################
    '#############################################################################################
    Friend Class Explorer
        Implements IDisposable
        Implements PrideTor.IOutlookWindow

        ''' <summary>
        ''' Host command bar collection of this explorer. It is assigned only after a bar is
        ''' created, and held WithEvents so OnUpdate can follow the bar's visibility.
        ''' </summary>
        Private WithEvents m_MsCommandBars As Office.CommandBars
        ''' <summary>
        ''' Menu object that builds and removes this explorer's custom bar; it stays Nothing on
        ''' hosts of version 14 and above.
        ''' </summary>
        Private m_CommandBar As PrideTorMenu.Commandbar

        ''' <summary>
        ''' WithEvents reference to the wrapped host explorer. Activate, Deactivate and Close arrive
        ''' through it until Dispose clears it, which also detaches those handlers.
        ''' </summary>
        Private WithEvents m_MsExplorer As MsOutlook.Explorer
        ''' <summary>
        ''' Application-level object created for this explorer, to which activation, deactivation
        ''' and close are passed on.
        ''' </summary>
        Private _VbExplorer As ThisApp.Explorer
        Private m_Key As String = ""

        ''' <summary>
        ''' True until the first Activate, which hands the value to the ThisApp object and then
        ''' clears it.
        ''' </summary>
        Private _FirstActivation As Boolean = True
        ''' <summary>
        ''' True once a bar exists, or from the start on hosts that need none; Activate retries
        ''' creation while it is False.
        ''' </summary>
        Private m_BarCreated As Boolean

        '==========================================================
        '=== New
        '==========================================================
        Friend Sub New(ByVal MsExplorer As MsOutlook.Explorer, ByVal sKey As String)
            ' The key is set before the Try, so the caller can still store this wrapper under its
            ' key and Close can find it even if later construction steps fail.
            m_Key = sKey

            Try
                ' The host reference is stored first, because the command bar, the ActiveWindow
                ' entry and the ThisApp object all reach the explorer through this wrapper.
                ' Registering in ActiveWindow before the ThisApp.Explorer is built makes this
                ' explorer the current entry while that constructor runs.
                m_MsExplorer = MsExplorer

                '=== Attach the CommandBar
                '--- Not any more for 2010 or higher
                If PrideTor.Outlook.Version < 14 Then
                    ' Hosts below major version 14 get a custom command bar. From 14 on, the flag
                    ' is set instead, so Activate never tries to build one.
                    CreateCommandBar()
                Else
                    m_BarCreated = True
                End If

                '=== Add this explorer to the ActiveWindow Collection
                ActiveWindow.Add(Me)

                '=== Run the Explorer's custom code
                _VbExplorer = New ThisApp.Explorer(Me)
            Catch ex As Exception
                ' Any construction error is only logged; the object is still returned and stored,
                ' with the remaining steps left undone.
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        '==========================================================
        '=== Dispose
        '==========================================================
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The body runs only once. disposed is set even when cleanup throws, so later calls do
            ' nothing. The steps go in order: close the ThisApp object while the wrapper still
            ' holds the host explorer, leave ActiveWindow, remove the bar, then drop the explorer
            ' reference and with it the event hookup.
            If disposed = False Then
                Try
                    '=== Close the child instance
                    _VbExplorer.Close()
                    _VbExplorer = Nothing

                    '=== Remove this explorer from the ActiveWindow Collection
                    ActiveWindow.Remove(Me)

                    '=== Remove the CommandBar
                    RemoveCommandBar()

                    m_MsExplorer = Nothing

                Catch ex As Exception
                    PrideTor.Log.WriteErr(Err)
                End Try
            End If
            disposed = True
        End Sub
        Protected disposed As Boolean = False
        Public Sub Dispose() _
        Implements System.IDisposable.Dispose
            ' Passing True and suppressing finalization is the usual IDisposable pattern; cleanup
            ' happens only through this call.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        '==========================================================
        '=== Class Properties
        '==========================================================
        Friend ReadOnly Property MsExplorer() As MsOutlook.Explorer
            Get
                Return m_MsExplorer
            End Get
        End Property

        '==========================================================
        '=== IOutlookWindow Interface Implementation
        '==========================================================
        Public ReadOnly Property MsWindow() As Object _
        Implements PrideTor.IOutlookWindow.MsWindow
            Get
                ' Exposes the host explorer to code that treats explorers and inspectors alike
                ' through IOutlookWindow.
                Return m_MsExplorer
            End Get
        End Property

        Public ReadOnly Property IsInspector() As Boolean _
        Implements PrideTor.IOutlookWindow.IsInspector
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property Caption() As String _
        Implements PrideTor.IOutlookWindow.Caption
            Get
                ' Name of the folder the explorer shows, or an empty string when there is no
                ' current folder or it cannot be read.
                Dim strTitle As String = ""
                Try
                    Dim FldActive As MsOutlook.Folder = CType(MsExplorer.CurrentFolder, MsOutlook.Folder)
                    strTitle = FldActive.Name
                Catch ex As Exception
                End Try
                Return strTitle
            End Get
        End Property

        Public ReadOnly Property MsgClass() As String _
        Implements PrideTor.IOutlookWindow.MsgClass
            Get
                ' Default message class of the current folder's items, or an empty string on any
                ' error.
                Dim strMsgClass As String = ""
                Try
                    Dim FldActive As MsOutlook.Folder = CType(MsExplorer.CurrentFolder, MsOutlook.Folder)
                    strMsgClass = FldActive.DefaultMessageClass
                Catch ex As Exception
                End Try
                Return strMsgClass
            End Get
        End Property

        Friend ReadOnly Property Key() As String
            Get
                Return m_Key
            End Get
        End Property

        '==========================================================
        '=== MsExplorer Activate/Deactivate/Close events
        '==========================================================
        Private Sub MsExplorer_Activate() Handles m_MsExplorer.Activate
            ' Re-adding moves this explorer to the end of the ActiveWindow lists, which makes it
            ' the current window.
            Try
                '=== Explorer Activate
                ActiveWindow.Add(Me)

                '=== Recreate the CommandBar
                If m_BarCreated = False Then
                    ' The bar is retried on each activation until creation succeeds, but only on
                    ' hosts below version 14.
                    If PrideTor.Outlook.Version < 14 Then
                        CreateCommandBar()
                    End If
                End If

                '=== Run the Explorer's custom code
                _VbExplorer.Activate(_FirstActivation)
                _FirstActivation = False

            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        ''' <summary>
        ''' Disposes and forgets this wrapper, then asks the host how many explorers remain. At
        ''' zero, the whole add-in is released through Application.Release with its default
        ''' host-shutdown mode.
        ''' </summary>
        Private Sub MsExplorer_Close() Handles m_MsExplorer.Close
            Try
                Explorers.Remove(m_Key)

                Dim oOutlook As MsOutlook.Application = PrideTor.Outlook.MsOutlook
                If oOutlook IsNot Nothing Then
                    Dim oExplorers As MsOutlook.Explorers = oOutlook.Explorers

                    If oExplorers IsNot Nothing AndAlso oExplorers.Count = 0 Then
                        Application.Release()
                    End If
                End If
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        ''' <summary>
        ''' Passes deactivation on to the ThisApp object. ActiveWindow order is left unchanged, so
        ''' this explorer stays current until another window activates.
        ''' </summary>
        Private Sub MsExplorer_Deactivate() Handles m_MsExplorer.Deactivate
            Try
                '=== Run the Explorer's custom code
                _VbExplorer.Deactivate()

            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        '==========================================================
        '=== SubObjects
        '==========================================================
        Friend ReadOnly Property CommandBar() As PrideTorMenu.Commandbar
            Get
                Return m_CommandBar
            End Get
        End Property

        Friend ReadOnly Property CommandbarCreated() As Boolean
            Get
                Return m_BarCreated
            End Get
        End Property

        '==========================================================
        '=== Command Bar Creation
        '==========================================================
        Private Sub CreateCommandBar()
            ' The menu object builds its bar for this explorer. If CreateBar returns Nothing, the
            ' flag stays False and the command bar collection is not hooked, so the next Activate
            ' tries again.
            m_CommandBar = New PrideTorMenu.Commandbar(Me)
            Dim Bar As Office.CommandBar = m_CommandBar.CreateBar
            If Bar IsNot Nothing Then
                m_BarCreated = True
                '=== The OnUpdate event needs a host reference
                m_MsCommandBars = m_MsExplorer.CommandBars
            End If
        End Sub

        '==========================================================
        '=== Command Bar Removal
        '==========================================================
        Private Sub RemoveCommandBar()
            ' Errors while removing the bar are ignored. The Finally block clears both references
            ' regardless, which also detaches the OnUpdate handler.
            Try
                If m_CommandBar IsNot Nothing AndAlso m_MsCommandBars IsNot Nothing Then
                    m_CommandBar.RemoveBar(m_MsCommandBars)
                End If
            Catch
            Finally
                m_MsCommandBars = Nothing
                m_CommandBar = Nothing
            End Try
        End Sub

        '==========================================================
        '=== CommandMgmt Handler Events
        '==========================================================
        '=== Handle any change in the commandbar visibility
        '=== It is saved in the settings.
        '==========================================================
        Private Sub MsCommandBars_OnUpdate() Handles m_MsCommandBars.OnUpdate
            ' The host raises OnUpdate often. The handler keeps the saved visibility of the
            ' explorer bar in step with the actual bar and writes settings only on a change.
            ' Example: the user hides the bar, so Visible is False while ShowExplorerCommandbar is
            ' True; the setting becomes False and is written once, and later updates find equal
            ' values and write nothing.
            If m_CommandBar Is Nothing Then Exit Sub
            Try
                ' Read-only settings are left as they are, even when the bar's visibility differs.
                If ThisApp.Settings.IsReadOnly() = False Then
                    Dim Bar As Office.CommandBar = m_CommandBar.MsBar
                    If Bar IsNot Nothing Then
                        Dim bolVisible As Boolean = Bar.Visible
                        If ThisApp.Settings.ShowExplorerCommandbar <> bolVisible Then
                            ThisApp.Settings.ShowExplorerCommandbar = bolVisible
                            ThisApp.Settings.Write()
                        End If
                    End If
                End If

            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

    End Class
#End Region

#Region "Friend Class Inspectors, Inspector"
    '#############################################################################################
    '#############################################################################################
    Friend Class Inspectors
        ''' <summary>
        ''' Host inspector collection, held WithEvents so that NewInspector is handled once Init has
        ''' assigned it.
        ''' </summary>
        Private Shared WithEvents _MsInspectors As MsOutlook.Inspectors
        ''' <summary>
        ''' Inspector wrappers keyed by their own key, so an inspector's Close handler can find and
        ''' dispose its wrapper.
        ''' </summary>
        Private Shared _coll As New Collection

        '==========================================================
        '=== Init
        '==========================================================
        Friend Shared Sub Init(ByVal MsInspectors As MsOutlook.Inspectors)
            ' Works like Explorers.Init, but is called only when ThisApp.UseInspector is True.
            Try
                _MsInspectors = MsInspectors
                If _MsInspectors.Count > 0 Then
                    Dim Inspector As MsOutlook.Inspector
                    For Each Inspector In _MsInspectors
                        Try
                            Add(Inspector)
                        Catch ex As Exception
                            PrideTor.Log.WriteErr(Err)
                        End Try
                    Next
                End If
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        '==========================================================
        '=== Add
        '==========================================================
        Private Shared Sub Add(ByVal MsInspector As MsOutlook.Inspector)
            ' The key is taken before the factory call, so an item the factory declines still uses
            ' up a key.
            Dim strKey As String = GetNextKey()
            Dim Child As PrideTor.IOutlookItem
            ' The ThisApp factory decides from the inspector's current item whether to handle it.
            ' Nothing means the window is not wrapped, not registered in ActiveWindow and not
            ' tracked here, so none of its events are handled.
            Child = ThisApp.Inspector.CreateChild(MsInspector.CurrentItem, strKey)
            If Child IsNot Nothing Then
                ' The child is passed to the wrapper, which builds the ThisApp.Inspector around
                ' it.
                Dim obj As New Inspector(MsInspector, strKey, Child)
                _coll.Add(obj, obj.Key)
            End If
        End Sub

        '==========================================================
        '=== Count
        '==========================================================
        Friend Shared ReadOnly Property Count() As Integer
            Get
                Return _coll.Count
            End Get
        End Property

        '==========================================================
        '=== Item (Key as String or Index)
        '==========================================================
        Friend Shared ReadOnly Property Item(ByVal key As Object) As Inspector
            Get
                ' Uses the same lookup rules as Explorers.Item: a String is a key, an Integer is a
                ' one-based position, and anything else gives Nothing.
                If TypeOf key Is String Then
                    If _coll.Contains(CStr(key)) = True Then
                        Return CType(_coll.Item(key), Inspector)
                    End If
                ElseIf TypeOf key Is Integer Then
                    If _coll.Count >= key Then
                        Return CType(_coll.Item(key), Inspector)
                    End If
                End If
                Return Nothing
            End Get
        End Property

        '==========================================================
        '=== Remove
        '==========================================================
        Friend Shared Sub Remove(ByVal key As Object)
            ' Disposes, then drops the wrapper, like Explorers.Remove; unknown keys are ignored.
            Try
                Dim obj As Inspector = Item(key)
                If obj IsNot Nothing Then
                    obj.Dispose()
                    _coll.Remove(key)
                End If
            Catch
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        '==========================================================
        '=== Events
        '==========================================================
        Private Shared Sub MsInspectors_NewInspector(ByVal Inspector As MsOutlook.Inspector) Handles _MsInspectors.NewInspector
            ' Raised by the host when an item window opens. Whether it gets tracked depends on the
            ' factory inside Add.
            Try
                Add(Inspector)
            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

    End Class

    '#############################################################################################
    '#############################################################################################
    Friend Class Inspector
        Implements IDisposable
        Implements PrideTor.IOutlookWindow

        ''' <summary>
        ''' WithEvents reference to the wrapped host inspector; Dispose clears it, which detaches
        ''' Activate, Deactivate and Close.
        ''' </summary>
        Private WithEvents m_MsInspector As MsOutlook.Inspector
        ''' <summary>
        ''' Application-level object for this inspector, built around the child the factory
        ''' returned.
        ''' </summary>
        Private _VbInspector As ThisApp.Inspector
        Private m_Key As String = ""

        ''' <summary>
        ''' True until the first Activate, which hands the value to the ThisApp object.
        ''' </summary>
        Private _FirstActivation As Boolean = True

        '==========================================================
        '=== New
        '==========================================================
        Friend Sub New(ByVal MsInspector As MsOutlook.Inspector, ByVal sKey As String, ByVal Child As PrideTor.IOutlookItem)
            ' The key is set before the Try, so the wrapper can still be stored and later closed
            ' under its key if construction fails.
            m_Key = sKey

            Try
                '=== Save the MsInspector object reference
                m_MsInspector = MsInspector

                ' Registering before the ThisApp.Inspector is built makes this inspector the
                ' current ActiveWindow entry while that constructor runs.
                ActiveWindow.Add(Me)

                '=== Run inspector's custom code
                _VbInspector = New ThisApp.Inspector(Me, Child)

            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
                ' Besides logging, an inspector construction error is shown to the user in a
                ' message box with the error description.
                MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
            End Try
        End Sub

        '==========================================================
        '=== Dispose
        '==========================================================
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Uses the same once-only guard and cleanup order as Explorer.Dispose, without the
            ' command bar step.
            If disposed = False Then
                Try
                    '=== Close the child instance
                    _VbInspector.Close()
                    _VbInspector = Nothing

                    '=== Remove the inspector from the ActiveWindow class
                    ActiveWindow.Remove(Me)

                    '=== Discharge the inspector references
                    m_MsInspector = Nothing

                Catch ex As Exception
                    PrideTor.Log.WriteErr(Err)
                End Try
            End If
            disposed = True
        End Sub
        Protected disposed As Boolean = False
        Public Sub Dispose() Implements System.IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        '==========================================================
        '=== Class Properties
        '==========================================================
        Friend ReadOnly Property MsInspector() As MsOutlook.Inspector
            Get
                Return m_MsInspector
            End Get
        End Property

        '==========================================================
        '=== IOutlookWindow Interface Implementation
        '==========================================================
        Public ReadOnly Property MsWindow() As Object Implements PrideTor.IOutlookWindow.MsWindow
            Get
                ' Exposes the host inspector to code that treats explorers and inspectors alike.
                Return m_MsInspector
            End Get
        End Property

        Public ReadOnly Property IsInspector() As Boolean Implements PrideTor.IOutlookWindow.IsInspector
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property Caption() As String Implements PrideTor.IOutlookWindow.Caption
            Get
                ' Unlike the explorer caption, this reads the host inspector directly without
                ' error handling, so a failure reaches the caller.
                Return MsInspector.Caption
            End Get
        End Property

        Public ReadOnly Property MsgClass() As String Implements PrideTor.IOutlookWindow.MsgClass
            Get
                Dim strMsgClass As String = ""
                Try
                    Dim Item As Object = MsInspector.CurrentItem
                    ' MessageClass is read late-bound because CurrentItem can be any Outlook item
                    ' type. The result is an empty string if there is no item or the property
                    ' cannot be read.
                    strMsgClass = CStr(Item.MessageClass)
                Catch ex As Exception
                End Try
                Return strMsgClass
            End Get
        End Property

        Friend ReadOnly Property Key() As String
            Get
                Return m_Key
            End Get
        End Property

        '==========================================================
        '=== MsInspector Activate/Deactivate/Close events
        '==========================================================
        Private Sub MsInspector_Activate() Handles m_MsInspector.Activate
            ' Re-adding makes this inspector the current window, then the ThisApp object is told
            ' whether this is its first activation.
            Try
                '=== Inspector Activate
                ActiveWindow.Add(Me)

                '=== Run the Inspector's custom code
                _VbInspector.Activate(_FirstActivation)
                _FirstActivation = False

            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        Private Sub MsInspector_Close() Handles m_MsInspector.Close
            Try
                ' Only disposes and forgets this wrapper; unlike an explorer close, it never
                ' releases the application.
                Inspectors.Remove(m_Key)

            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

        Private Sub MsInspector_Deactivate() Handles m_MsInspector.Deactivate
            Try
                '=== Run the Inspector's custom code
                _VbInspector.Deactivate()

            Catch ex As Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

    End Class
#End Region

End Class
