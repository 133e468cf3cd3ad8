Option Explicit On

Imports OlInterop = Microsoft.Office.Interop.Outlook

Partial Class PrideTor
  ''' <summary>
  ''' Shared Outlook objects set by the add-in, plus helpers that read the active window and the
  ''' selection.
  ''' </summary>
  Friend Class Outlook

    Friend Shared MsOutlook As OlInterop.Application
    Friend Shared MsSession As OlInterop.NameSpace
    Friend Shared g_CmdBarCounter As Integer
    ''' <summary>
    ''' Set while the add-in shuts down. GetExplorersCount returns 0 while it is set.
    ''' </summary>
    Friend Shared UnloadingAddin As Boolean

    Private Shared _Version As Integer

#Region " Helper functions "

    ' auf Gleichheit von Outlook-Items testen
    Friend Shared Function CompareItems(ByVal item1 As Object, ByVal item2 As Object) As Boolean
      ' Two Nothing values count as equal. EntryIDs are compared without regard to case. Errors
      ' are logged and give False.
      Try
        If item1 Is Nothing AndAlso item2 Is Nothing Then
          Return True
        ElseIf item1 Is Nothing OrElse item2 Is Nothing Then
          Return False
        Else
          Dim item1Id As String = DirectCast(item1.EntryId, String).ToLower
          Dim item2Id As String = DirectCast(item2.EntryId, String).ToLower
          Return item1Id = item2Id
        End If
      Catch ex As Exception
        Log.WriteErr(Err)
        Return False
      End Try
    End Function

    ' prüft, ob der Ordner als Outbox gesetzt wurde
    Friend Shared Function FolderIsOutbox(ByVal Folder As OlInterop.Folder) As Boolean
      Return FolderIsDefaultFolder(Folder, OlInterop.OlDefaultFolders.olFolderOutbox)
    End Function

    ' prüft, ob der Ordner der angegebene Standardordner ist
    Friend Shared Function FolderIsDefaultFolder(ByVal Folder As OlInterop.Folder, ByVal FolderType As OlInterop.OlDefaultFolders) As Boolean

      Dim oFolder As OlInterop.MAPIFolder

      ' Needs MsSession. Without it the error is logged and False is returned.
      Try
        If Not Folder Is Nothing Then
          oFolder = MsSession.GetDefaultFolder(FolderType)
          Return (Folder.EntryID.ToLower = oFolder.EntryID.ToLower)
        End If
      Catch ex As Exception
        Log.WriteErr(Err)
      End Try

      Return False

    End Function

    ''' <summary>
    ''' Turns commas into semicolons and removes one space after each separator, e.g. "A, B,C"
    ''' becomes "A;B;C".
    ''' </summary>
    Friend Shared Function GetCleanCategories(ByVal Categories As String) As String
      Categories = Categories.Replace(",", ";")
      Categories = Categories.Replace("; ", ";")

      Return Categories
    End Function

    ''' <summary>
    ''' Returns the first selected item of an active Explorer, or the item of the active Inspector.
    ''' Returns Nothing on error or when nothing is selected.
    ''' </summary>
    Friend Shared Function GetCurrentItem() As Object
      Dim olWnd As Object
      Dim olSel As OlInterop.Selection = Nothing
      Dim oItem As Object

      olWnd = Nothing
      oItem = Nothing

      Try
        If MsOutlook IsNot Nothing Then
          olWnd = MsOutlook.ActiveWindow()
          If olWnd IsNot Nothing Then
            If TypeOf olWnd Is OlInterop.Explorer Then
              ' Explorer
              olSel = GetExplorerSelection(CType(olWnd, OlInterop.Explorer))
              If olSel IsNot Nothing AndAlso olSel.Count Then
                ' Selection indexes start at 1.
                oItem = olSel.Item(1)
              End If
            Else
              ' Inspector
              olWnd = MsOutlook.ActiveInspector()
              If olWnd IsNot Nothing Then
                oItem = olWnd.CurrentItem
              End If
            End If
          End If
        End If
      Catch ex As Exception
      End Try
      Return oItem
    End Function

    ''' <summary>
    ''' Same source as GetCurrentItem, but returns every selected item in a 1-based Collection.
    ''' Never returns Nothing.
    ''' </summary>
    Friend Shared Function GetCurrentItems() As Microsoft.VisualBasic.Collection
      Dim olWnd As Object = Nothing
      Dim olSel As OlInterop.Selection
      Dim oItems As New Microsoft.VisualBasic.Collection
      Dim i As Integer

      Try
        If MsOutlook IsNot Nothing Then
          olWnd = MsOutlook.ActiveWindow()
          If olWnd IsNot Nothing Then
            If TypeOf olWnd Is OlInterop.Explorer Then
              ' Explorer
              olSel = GetExplorerSelection(CType(olWnd, OlInterop.Explorer))
              If olSel IsNot Nothing Then
                For i = 1 To olSel.Count
                  oItems.Add(olSel.Item(i), Nothing, Nothing, Nothing)
                Next
              End If
            Else
              ' Inspector
              olWnd = MsOutlook.ActiveInspector()
              If olWnd IsNot Nothing Then
                oItems.Add(olWnd.CurrentItem, Nothing, Nothing, Nothing)
              End If
            End If
          End If
        End If
      Catch
      End Try
      Return oItems
    End Function

    Friend Shared Function GetCurrentFolder(ByVal Exp As OlInterop.Explorer) As OlInterop.MAPIFolder
      Try
        If Exp IsNot Nothing Then
          Return Exp.CurrentFolder
        Else
          Return Nothing
        End If
      Catch
        Return Nothing
      End Try
    End Function

    ' Ermittelt die aktuell für den Explorer selektierten Objekte
    ' Wenn der Explorer sich in per Code im Suchordner befindet und Exp.Selection aufgerufen wird, ergibt das einen Fehler: Exception from HRESULT: 0x80020005
    Friend Shared Function GetExplorerSelection(ByVal Exp As OlInterop.Explorer) As OlInterop.Selection
      Dim fo As OlInterop.MAPIFolder = Nothing
      Dim it As OlInterop.Items = Nothing

      If Not Exp Is Nothing Then
        Try
          fo = Exp.CurrentFolder()
          If Not fo Is Nothing Then
            it = fo.Items()
            ' Selection is read only when the current folder holds items. An empty folder gives
            ' Nothing.
            If Not it Is Nothing AndAlso it.Count > 0 Then
              Return Exp.Selection()
            End If
          End If
        Catch
        End Try
      End If

      Return Nothing
    End Function

    ' Anzahl mit Explorern / Inspektoren
    Friend Shared Function GetExplorersCount() As Integer
      Dim oExps As OlInterop.Explorers = Nothing

      ' dieser Aufruf funzt auch bei OL2003 nicht, wenn Explorers ausgerufen werden, wenn das Add-In sich grade abmeldet.
      ' Mit Flag wartet man, bis der Rest der Outlook-Session bei OL2003 geschlossen wird, OL2000 stürzt nicht aus

      If UnloadingAddin = False Then
        Try
          If MsOutlook IsNot Nothing Then
            oExps = MsOutlook.Explorers()
            If Not oExps Is Nothing Then
              Return oExps.Count()
            End If
          End If
        Catch ex As Exception
        End Try
      End If
      Return 0
    End Function

    ' Checks if opened
    Friend Shared Function ItemIsOpened(ByVal Item As Object) As Boolean
      Dim EntryId As String
      Dim s As String
      Dim olInspectors As OlInterop.Inspectors
      Dim oInspector As OlInterop.Inspector
      Dim oInspItem As Object

      ' Any error, including an item without an EntryID, is reported as opened.
      Try
        ' Ist das Element in einem Inspector geöffnet?
        EntryId = DirectCast(Item.EntryId, String).ToLower
        s = ""
        oInspItem = Nothing
        olInspectors = MsOutlook.Inspectors
        For Each oInspector In olInspectors
          oInspItem = oInspector.CurrentItem
          s = DirectCast(oInspItem.EntryId, String).ToLower
          If EntryId = s Then
            Return True
          End If
        Next
        Return False

      Catch ex As Exception
        Log.WriteErr(Err)
        Return True
      End Try
    End Function

    ' MS Outlook Version
    Friend Shared ReadOnly Property Version() As Integer
      Get
        ' A nonzero value is cached; 0 is computed again on every call. The first two characters
        ' decide, e.g. "16.0.0" gives 16 and "9.0" gives 9.
        If _Version Then Return _Version
        If MsOutlook IsNot Nothing Then
          Dim s As String = MsOutlook.Version.Substring(0, 2)
          Select Case s
            Case "8."
              _Version = 8
            Case "9."
              _Version = 9
            Case Else
              If IsNumeric(s) Then
                _Version = CInt(s)
              Else
                _Version = 0
              End If
          End Select
        Else
          _Version = 0
        End If
        Return _Version
      End Get
    End Property

#End Region

  End Class
End Class
