Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Simulates part of the PrideTor.dll to exchange information with ThisApp.vb. 
''' </summary>
''' <remarks></remarks>
Partial Class PrideTorOutlook

    Friend Class Application

        ''' <summary>
        ''' Called by the host (the Outlook Addin framework).
        ''' </summary>
        ''' <param name="Host">The Outlook application instance.</param>
        ''' <remarks></remarks>
        Friend Shared Sub Startup(ByVal Host As Outlook.Application)
            ' Stored before the explorers are wrapped, so handlers can already reach Outlook.
            PrideTor.Outlook.MsOutlook = Host
            PrideTor.Outlook.MsSession = Host.GetNamespace("mapi")

            With PrideTor.Outlook.MsOutlook
                PrideTorOutlook.Explorers.Init(.Explorers)
            End With
        End Sub


        ''' <summary>
        ''' Called by the host (the Outlook addin framework).
        ''' </summary>
        ''' <remarks></remarks>
        Friend Shared Sub Release()
            Try
                ' Set first, so code running inside ThisApp.Application.Release can tell that
                ' the add-in is unloading.
                PrideTor.Outlook.UnloadingAddin = True

                ' Call Release on your ThisApp.Application object first.
                ThisApp.Application.Release()
            Catch ex As System.Exception
                PrideTor.Log.WriteErr(Err)
            Finally
                ' Now release the PrideTorOutlook class
                PrideTor.Outlook.MsSession = Nothing
                ' The Finally block clears these references even when
                ' ThisApp.Application.Release throws, because that exception is logged and swallowed.
                PrideTor.Outlook.MsOutlook = Nothing
                ' Collecting and then waiting for finalizers releases unreferenced COM
                ' wrappers now instead of at some later collection.
                GC.Collect()
                GC.WaitForPendingFinalizers()
            End Try
        End Sub

    End Class

    Friend Class Explorers

#Region "Collection Mimic"

        ''' <summary>
        ''' Wrappers are keyed by their GetNextKey string.
        ''' </summary>
        Private Shared _coll As Collection = New Collection

        ''' <summary>
        ''' A shared field keeps the Explorers object referenced, so NewExplorer keeps firing.
        ''' </summary>
        Private Shared WithEvents _MsExplorers As Outlook.Explorers

        Friend Shared Sub Init(ByVal MsExplorers As Outlook.Explorers)

            Dim objExp As Outlook.Explorer

            Try
                _MsExplorers = MsExplorers
                ' Windows already open at startup are wrapped here. Each Add has its own Try,
                ' so one failure does not skip the rest.
                If _MsExplorers.Count > 0 Then
                    For Each objExp In _MsExplorers
                        Try
                            Add(objExp)
                        Catch ex As System.Exception
                            PrideTor.Log.WriteErr(Err)
                        End Try
                    Next
                End If
            Catch ex As System.Exception
                PrideTor.Log.WriteErr(Err)
            End Try

        End Sub

        Private Shared Sub Add(ByVal MsExplorer As Outlook.Explorer)
            Dim sKey As String = PrideTorOutlook.GetNextKey()
            Dim oExpNew As New PrideTorOutlook.Explorer(MsExplorer, sKey)
            _coll.Add(oExpNew, oExpNew.Key)
        End Sub

        Friend Shared ReadOnly Property Count() As Integer
            Get
                Return _coll.Count
            End Get
        End Property

        Friend Shared ReadOnly Property Item(ByVal key As Object) As PrideTorOutlook.Explorer
            Get
                ' A string key that is not present falls through and returns Nothing.
                If TypeOf key Is String Then
                    If _coll.Contains(key) Then
                        Return _coll.Item(key)
                    End If
                End If
                ' An integer key is a 1-based position. With three windows, 3 returns the last
                ' one and 4 returns Nothing.
                If TypeOf key Is Integer AndAlso _coll.Count >= key Then
                    Return _coll.Item(key)
                End If
                Return Nothing
            End Get
        End Property

        Friend Shared Sub Remove(ByVal key As Object)
            Try
                Dim oExplorer As Explorer = Explorers.Item(key)
                If Not oExplorer Is Nothing Then
                    ' The wrapper is disposed before removal so that its event handlers are
                    ' unhooked. A key that is not found does nothing.
                    oExplorer.Dispose()
                    _coll.Remove(key)
                End If
            Catch ex As System.Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub

#End Region

#Region "Explorers"
        ' The Outlook.Explorers.NewExplorer event will only
        ' occur if the user opens a new window that is not already
        ' known by the Explorers collection. I.e. the only time NewExplorer
        ' should occur is when you have opened a Folder in its own window.

        ' Note: fires before the Explorer is activated

        Private Shared Sub MsExplorers_NewExplorer(ByVal Explorer As Microsoft.Office.Interop.Outlook.Explorer) Handles _MsExplorers.NewExplorer
            Try
                ' NewExplorer fires before activation, so the wrapper exists in time to report
                ' its first Activate.
                Add(Explorer)
            Catch ex As System.Exception
                PrideTor.Log.WriteErr(Err)
            End Try
        End Sub
#End Region

    End Class
End Class
