Option Explicit On

Partial Class PrideTor
  ''' <summary>
  ''' Creates COM objects from the ProgID prefix in PROG_ID and keeps one shared RDO session.
  ''' </summary>
  Friend Class Dimdo

    Private Const PROG_ID As String = "dimdo."
    Friend Const USERPROP_GUID As String = "{00020329-0000-0000-C000-000000000046}"

#Region " Binding ----------------------------------------------------------------------- "

    ''' <summary>
    ''' Outlook Namespace. When set, the RDO session reuses its MAPI session instead of logging on
    ''' separately.
    ''' </summary>
    Friend Shared g_Ns As Object = Nothing
    ''' <summary>
    ''' True only when this class made its own logon and therefore must log off.
    ''' </summary>
    Private Shared _LogoffSession As Boolean = False
    Private Shared _Session As Redemption.RDOSession = Nothing
    Private Shared _Utils As Redemption.MAPIUtils = Nothing

#End Region

#Region " Dispose "

    ''' <summary>
    ''' Cleanup releases the MAPIUtils object. The next Utils access creates a new one.
    ''' </summary>
    Friend Shared Sub DisposeMapiUtils()
      Try
        If _Utils IsNot Nothing Then
          _Utils.Cleanup()
          _Utils = Nothing
        End If
      Catch
      End Try
    End Sub

#End Region

#Region " Session Handling "

    ''' <summary>
    ''' Each access makes sure a logged-on session exists, creating it on first use.
    ''' </summary>
    Friend Shared ReadOnly Property Session() As Redemption.RDOSession
      Get
        Logon(_Session, g_Ns)
        Return _Session
      End Get
    End Property

    ''' <summary>
    ''' With an Outlook Namespace, the session takes over its MAPIOBJECT and is never logged off
    ''' here. Otherwise it calls Logon itself and logs off later only in Redemption standalone mode.
    ''' </summary>
    Private Shared Sub Logon(ByRef Session As Redemption.RDOSession, Optional ByVal olNs As Object = Nothing)
      If Session Is Nothing Then Session = CType(CreateObject(PROG_ID & "dimdosession"), Redemption.RDOSession)
      If Session.LoggedOn = False Then
        If olNs IsNot Nothing Then
          Session.MAPIOBJECT = olNs.MAPIOBJECT
          _LogoffSession = False
        Else
          Session.Logon(, , , False)
          If ThisApp.IsRedemptionStandAlone Then
            _LogoffSession = True
          Else
            _LogoffSession = False
          End If
        End If
      End If
    End Sub

    ''' <summary>
    ''' Dispose False keeps the session object for reuse. Only a session this class logged on itself
    ''' is logged off.
    ''' </summary>
    Friend Shared Sub LogOff(Optional ByVal Dispose As Boolean = True)
      Try
        If _Session IsNot Nothing Then
          If _LogoffSession Then
            _Session.Logoff()
            _LogoffSession = False
          End If
          If Dispose Then
            _Session = Nothing
          End If
        End If
      Catch
      End Try

    End Sub

#End Region

#Region " Rdo Object Creation "

    Friend Shared ReadOnly Property Utils() As Redemption.MAPIUtils
      Get
        If _Utils Is Nothing Then
          _Utils = CreateMapiUtils()
        End If
        Return _Utils
      End Get
    End Property

    ''' <summary>
    ''' Wraps an Outlook item in a safe object named "sf" plus the item type without a trailing
    ''' "Item". For example, MailItem becomes PROG_ID &amp; "sfMail". A type without such a class
    ''' throws in CreateObject.
    ''' </summary>
    Friend Shared Function CreateSafeObject(ByVal oItem As Object) As Object
      Dim o As Object = Nothing
      Dim sType As String = ""

      If oItem Is Nothing Then Return Nothing
      sType = TypeName(oItem)
      If sType.EndsWith("item", StringComparison.OrdinalIgnoreCase) Then
        sType = sType.Substring(0, sType.Length - 4)
      End If
      sType = "sf" & sType
      o = CreateObject(PROG_ID & sType)
      o.Item = oItem

      Return o

    End Function

    ''' <summary>
    ''' The raw MAPI table is assigned through late binding.
    ''' </summary>
    Friend Shared Function CreateMapiTable(ByVal RawTable As Object) As Redemption.MAPITable
      Dim o As Object = CreateObject(PROG_ID & "sfTable")
      o.Item = RawTable
      Return CType(o, Redemption.MAPITable)
    End Function

    Friend Shared Function CreateMapiTable() As Redemption.MAPITable
      Return CType(CreateObject(PROG_ID & "sfTable"), Redemption.MAPITable)
    End Function

    Friend Shared Function CreateMapiUtils() As Redemption.MAPIUtils
      Return CType(CreateObject(PROG_ID & "sfUtils"), Redemption.MAPIUtils)
    End Function

#End Region

#Region " Object Provider "

    ''' <summary>
    ''' Read-only when the lowest bit (value 1) of PR_ACCESS is clear. For example, access 2 gives
    ''' (2 Or 1) = 3, which differs from 2, so the result is True. A missing property or a logged
    ''' error gives False.
    ''' </summary>
    Friend Shared Function FolderIsReadOnly(ByVal Folder As Object) As Boolean
      Dim iAccess As Integer
      Dim iPropTag As Integer
      Dim oRdoFolder As Redemption.RDOFolder = Nothing
      Try
        iPropTag = &HFF40003 ' PR_ACCESS
        If Folder IsNot Nothing Then
          If TypeOf Folder Is Redemption.RDOFolder Then
            oRdoFolder = CType(Folder, Redemption.RDOFolder)
          Else
            oRdoFolder = Dimdo.GetRdoFolder(Folder)
          End If
          If oRdoFolder(iPropTag) IsNot Nothing Then
            iAccess = CInt(oRdoFolder(iPropTag))
            If (iAccess Or 1) <> iAccess Then
              Return True
            End If
          End If
        End If
        Return False
      Catch ex As Exception
        Log.WriteErr(Err)
      End Try
    End Function

    ''' <summary>
    ''' Same test on an item through its safe object. A missing property or a logged error gives
    ''' False.
    ''' </summary>
    Friend Shared Function ItemIsReadOnly(ByVal Item As Object) As Boolean

      Dim iAccess As Integer
      Dim iPropTag As Integer
      Dim o As Object
      Dim oRdoItem As Object

      Try
        oRdoItem = Nothing
        iPropTag = &HFF40003 ' PR_ACCESS

        If Item IsNot Nothing Then

          o = CreateSafeObject(Item)
          oRdoItem = o.Fields(iPropTag)

          If oRdoItem IsNot Nothing Then

            iAccess = CInt(o.Fields(iPropTag))
            If (iAccess Or 1) <> iAccess Then
              Return True
            End If

          End If
        End If

      Catch ex As Exception
        Log.WriteErr(Err)
      End Try

    End Function

    ''' <summary>
    ''' Reopens the item through the Namespace in g_Ns, using the parent folder's StoreID when there
    ''' is one. Returns Nothing when g_Ns is not set or the item has no EntryID.
    ''' </summary>
    Friend Shared Function GetOutlookItem(ByVal Item As Object) As Object

      Dim oParent As Object
      Dim sEntryId As String = ""
      Dim sStoreId As String = ""

      oParent = Nothing

      If g_Ns IsNot Nothing AndAlso Item IsNot Nothing Then

        sEntryId = CStr(Item.EntryID)
        oParent = Item.Parent
        If oParent IsNot Nothing Then
          sStoreId = CStr(oParent.StoreID)
        End If

        If sEntryId.Length > 0 Then
          If sStoreId.Length > 0 Then
            Return g_Ns.GetItemFromID(sEntryId, sStoreId)
          Else
            Return g_Ns.GetItemFromID(sEntryId)
          End If
        End If
      End If

      Return Nothing

    End Function

    ''' <summary>
    ''' The folder must expose EntryID and StoreID. Session logs on if needed before the folder is
    ''' opened.
    ''' </summary>
    Friend Shared Function GetRdoFolder(ByVal OLFolder As Object) As Redemption.RDOFolder

      Dim sEntryId As String
      Dim sStoreId As String

      sEntryId = ""
      sStoreId = ""

      If OLFolder IsNot Nothing Then

        sEntryId = CStr(OLFolder.EntryId)
        sStoreId = CStr(OLFolder.StoreId)

        Return Session.GetFolderFromID(sEntryId, sStoreId)

      End If

      Return Nothing

    End Function

    ''' <summary>
    ''' Same lookup as GetOutlookItem, but through the RDO session. Without a parent StoreID the
    ''' store-less lookup is used.
    ''' </summary>
    Friend Shared Function GetRdoMessage(ByVal Item As Object) As Redemption.RDOMail

      Dim sEntryId As String = ""
      Dim oParent As Object
      Dim sStoreId As String = ""

      If Item IsNot Nothing Then

        sEntryId = CStr(Item.EntryId)

        oParent = Item.Parent
        If oParent IsNot Nothing Then
          sStoreId = CStr(oParent.StoreID)
        End If

        If sEntryId.Length Then
          If sStoreId.Length > 0 Then
            Return Session.GetMessageFromID(sEntryId, sStoreId)
          Else
            Return Session.GetMessageFromID(sEntryId)
          End If
        End If
      End If

      Return Nothing

    End Function

    ''' <summary>
    ''' An empty EntryId gives Nothing. An empty StoreID uses the lookup without a store.
    ''' </summary>
    Friend Shared Function GetRdoMessage(ByVal EntryId As String, Optional ByVal StoreID As String = "") As Redemption.RDOMail
      If String.IsNullOrEmpty(EntryId) = False Then
        If String.IsNullOrEmpty(StoreID) = False Then
          Return Session.GetMessageFromID(EntryId, StoreID)
        Else
          Return Session.GetMessageFromID(EntryId)
        End If
      End If
      Return Nothing
    End Function

#End Region

#Region " Table value "

    ''' <summary>
    ''' A MAPI table cell holds this error code as an Integer when the property is missing.
    ''' </summary>
    Friend Const PropDoesNotExist As Integer = &H8004010F

    ''' <summary>
    ''' Row is a late-bound array of cell values. A missing or Nothing cell gives "".
    ''' </summary>
    Friend Shared Function GetRowValueString(ByVal Row As Object, ByVal Index As Integer) As String
      If Row Is Nothing Then Return String.Empty
      If Row.Length <= Index Then Return String.Empty
      If TypeOf Row(Index) Is Integer AndAlso Row(Index) = PropDoesNotExist Then Return String.Empty
      If Row(Index) Is Nothing Then Return String.Empty
      Return CStr(Row(Index))
    End Function

    ''' <summary>
    ''' A missing cell gives an empty Object array, but a Nothing row gives String.Empty, so callers
    ''' can receive two different empty shapes.
    ''' </summary>
    Friend Shared Function GetRowValueArray(ByVal Row As Object, ByVal Index As Integer) As Object
      If Row Is Nothing Then Return String.Empty
      If Row.Length <= Index Then Return String.Empty
      If TypeOf Row(Index) Is Integer AndAlso Row(Index) = PropDoesNotExist Then GoTo LnoData
      If Row(Index) Is Nothing Then GoTo LnoData
      Return Row(Index)
LnoData:
      Return Array.CreateInstance(GetType(Object), 0)
    End Function

#End Region

#Region " EntryIds "

    ''' <summary>
    ''' Prefers the table value and falls back to EID. The binary ID is turned into text through
    ''' MAPIUtils. Returns "" when both are missing.
    ''' </summary>
    Friend Shared Function GetValidEntryId(ByVal EIDFromTable As Object, ByVal EID As Object) As String
      Dim VarEID As Object = Nothing
      If Dimdo.TableValueIsValid(EIDFromTable, VarEID) = False AndAlso Dimdo.TableValueIsValid(EID, VarEID) = False Then
        Return String.Empty
      Else
        Return Dimdo.Utils.HrArrayToString(VarEID)
      End If
    End Function

#End Region

#Region " Information gathering "

    ''' <summary>
    ''' Errors are logged and reported as False.
    ''' </summary>
    Friend Shared Function IsImapStore(ByVal Store As Redemption.RDOStore) As Boolean
      Try
        If Store IsNot Nothing Then
          Return (Store.StoreKind = Redemption.TxStoreKind.skIMAP4)
        Else
          Return False
        End If
      Catch ex As Exception
        Log.WriteErr(Err)
        Return False
      End Try
    End Function

    ''' <summary>
    ''' Nothing and the missing-property code count as invalid and clear Value. Anything else is
    ''' copied into Value.
    ''' </summary>
    Friend Shared Function TableValueIsValid(ByVal Data As Object, ByRef Value As Object) As Boolean
      If TypeOf Data Is Integer AndAlso Data = Dimdo.PropDoesNotExist Then
      ElseIf Data Is Nothing Then
      Else : GoTo LisValid
      End If
      Value = Nothing
      Return False
LisValid:
      Value = Data
      Return True
    End Function

#End Region

  End Class
End Class
