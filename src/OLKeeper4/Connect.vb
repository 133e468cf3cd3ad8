' Connects an add-in to Outlook and routes Outlook's ribbon callbacks into the application code.
' Office creates the COM class and calls OnConnection, which turns on visual styles and passes the
' Outlook Application to PrideTorOutlook.Application.Startup. OnDisconnection hands the remove
' mode to Release. GetCustomUI supplies the ribbon XML. OnLoad stores the IRibbonUI in a shared
' field that other code reads through Ribbon, so that property stays Nothing until Office has
' called OnLoad. Each other ribbon callback forwards to ThisApp.Menu, logs any exception through
' Err, shows a message box, and returns a neutral value so no exception reaches Outlook.
Imports Extensibility
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Core


#Region " Class Connect "

''' <summary>
''' The three identifier constants give the class its COM identity for the class, its interface and
''' its events, so changing them makes existing registrations point at a class that no longer
''' exists.
''' </summary>
<ComClass(Connect.ClassId, Connect.InterfaceId, Connect.EventsId)> _
Public Class Connect


    Implements Extensibility.IDTExtensibility2
    Implements Microsoft.Office.Core.IRibbonExtensibility

#Region " Fields  "

    ''' <summary>
    ''' Shared so every Connect instance and other add-in code see one ribbon reference; it is
    ''' Nothing until Office calls OnLoad.
    ''' </summary>
    Private Shared m_Ribbon As IRibbonUI

    Public Const ClassId As String = "2452A646-5FC1-452B-BD94-2E0022E3F801"
    Public Const InterfaceId As String = "F1C725CD-E711-4383-AD72-3E1BEADFA90C"
    Public Const EventsId As String = "0311520E-350C-45EA-A6E2-440C59B02AA2"

#End Region

#Region " Constructor "

    ''' <summary>
    ''' A public parameterless constructor is needed so COM can create the add-in class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Properties "


    ''' <summary>
    ''' Returns Nothing if read before OnLoad has run, so callers must not assume a ribbon exists
    ''' during early startup.
    ''' </summary>
    Friend Shared ReadOnly Property Ribbon() As IRibbonUI
        Get
            Return m_Ribbon
        End Get
    End Property
#End Region

#Region "  Callbacks IDTExtensibility2 Implementation "

    ' ---------------------------------------------------
    ' on_Load: Callback OnLoad Visual Studio erschlägt Ribbon
    ' ---------------------------------------------------
    Public Sub OnLoad(ByVal Ribbon As IRibbonUI)
        ' Office calls this by name through the onLoad attribute in the ribbon XML, so the method
        ' must stay public and keep this signature.
        m_Ribbon = Ribbon
    End Sub

    ' ---------------------------------------------------
    ' on_Connection : Implementation von IDTExtensibility2 Interface
    ' ---------------------------------------------------
    Private Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As Extensibility.ext_ConnectMode, ByVal AddInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection

        ' Any startup failure is kept inside Outlook's load call and only logged, so Outlook keeps
        ' running but the add-in may be left partly started.
        Try

            ' Aktivieren Sie die visuellen XP Styles 
            System.Windows.Forms.Application.EnableVisualStyles()

            ' Startup: OLapplication
            PrideTorOutlook.Application.Startup(CType(Application, Outlook.Application))


        Catch ex As Exception
            ' The inner Try keeps a failing log write from turning a logged startup error into one
            ' that escapes to Outlook.
            Try
                ' In Visual Basic, Catch also fills the Err object, so Err here describes the same
                ' exception as ex.
                PrideTor.Log.WriteErr(Err)
            Catch
            End Try
        End Try

    End Sub

    ' ---------------------------------------------------
    ' on_Disconnection : Implementation von IDTExtensibility2 Interface
    ' ---------------------------------------------------
    Private Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection

        ' Errors during release are dropped without logging, so Outlook's unload is never
        ' interrupted by cleanup code.
        Try

            ' Garbage Collection
            PrideTorOutlook.Application.Release(RemoveMode)

        Catch

        End Try

    End Sub

    ' ---------------------------------------------------
    ' on_AddinsUpdate: Implementation von IDTExtensibility2 Interface
    ' ---------------------------------------------------
    Private Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

    End Sub

    ' ---------------------------------------------------
    ' on_BeginShutdown: Implementation von IDTExtensibility2 Interface
    ' ---------------------------------------------------
    Private Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown

    End Sub

    ' ---------------------------------------------------
    ' on_StartupComplete: Implementation von IDTExtensibility2 Interface
    ' ---------------------------------------------------
    Private Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete

    End Sub

#End Region

#Region " Callbacks Ribbon "

    ' ---------------------------------------------------
    ' GetCustomUI: Ribbonstructure zurückgeben
    ' ---------------------------------------------------
    Private Function GetCustomUI(ByVal RibbonID As String) As String Implements IRibbonExtensibility.GetCustomUI

        ' On failure the user sees the message and Office receives an empty string, which leaves
        ' that window with no custom ribbon controls.
        Try

            ' Outlook calls this once per window type with its ribbon ID, so RibbonXml must pick
            ' the markup for that ID.
            Return ThisApp.Menu.RibbonXml(RibbonID)


        Catch ex As Exception
            PrideTor.Log.WriteErr(Err)
            MsgBox(Err.Description, MsgBoxStyle.Information, Nothing)
            Return ""
        End Try

    End Function


    ' ---------------------------------------------------
    ' MsoButtonClick: generischer Callback für Ribbon-elemente
    '                 ein OfficeButtonClick
    ' ---------------------------------------------------
    Public Sub MsoButtonClick(ByVal Control As IRibbonControl, ByRef Cancel As Boolean)

        ' This two-argument signature matches a repurposed built-in command, and the ByRef Cancel
        ' is passed through so Menu can decide whether Outlook's own action still runs.
        Try

            ThisApp.Menu.ButtonClick(Control, Cancel)

        Catch ex As Exception
            PrideTor.Log.WriteErr(Err)
            MsgBox(Err.Description, MsgBoxStyle.Information, Nothing)
        End Try

    End Sub


    ' ---------------------------------------------------
    ' MyButtonClick: generischer Callback für Ribbon-elemente
    '                 ein PrideTor.ButtonClick
    ' ---------------------------------------------------
    Public Sub MyButtonClick(ByVal Control As IRibbonControl)

        Try

            ' Custom buttons have no built-in action to cancel, so Nothing is passed and anything
            ' ButtonClick writes into it is discarded.
            ThisApp.Menu.ButtonClick(Control, Nothing)

        Catch ex As Exception
            PrideTor.Log.WriteErr(Err)
            MsgBox(Err.Description, MsgBoxStyle.Information, Nothing)
        End Try

    End Sub

    ' ---------------------------------------------------
    ' TextChanged: Suchfeldänderungen abfangen (Texte)
    ' ---------------------------------------------------
    Public Sub TextboxChange(ByVal Control As IRibbonControl, ByVal Text As String)

        Try

            ' Office delivers the edit box text after the user commits it, not on every keystroke.
            ThisApp.Menu.TextboxChange(Control, Text)

        Catch ex As Exception
            PrideTor.Log.WriteErr(Err)
            MsgBox(Err.Description, MsgBoxStyle.Information, Nothing)
        End Try

    End Sub

    ' ---------------------------------------------------
    ' ToggleButtonClick: 
    ' ---------------------------------------------------
    Public Sub ToggleButtonClick(ByVal Control As IRibbonControl, ByRef pressed As Object)

        Try

            ' pressed is passed by reference as an Object, so the new toggle state reaches Menu
            ' unchanged in whatever form Office supplies it.
            ThisApp.Menu.ToggleButtonClick(Control, pressed)

        Catch ex As Exception
            PrideTor.Log.WriteErr(Err)
            MsgBox(Err.Description, MsgBoxStyle.Information, Nothing)
        End Try

    End Sub

    ' ---------------------------------------------------
    ' Pressed: 
    ' ---------------------------------------------------
    Public Function GetTogglePressed(ByVal Control As IRibbonControl) As Boolean
        Try
            ' On error False is returned, so the toggle shows as not pressed.
            Return ThisApp.Menu.GetTogglePressed(Control)

        Catch ex As Exception
            PrideTor.Log.WriteErr(Err)
            MsgBox(Err.Description, MsgBoxStyle.Information, Nothing)
            Return False
        End Try
    End Function

    ' ---------------------------------------------------
    ' GetEnabled
    ' ---------------------------------------------------
    Public Function GetEnabled(ByVal Control As IRibbonControl) As Boolean
        Try
            ' On error False is returned, which greys the control out.
            Return ThisApp.Menu.GetEnabled(Control)

        Catch ex As Exception
            PrideTor.Log.WriteErr(Err)
            MsgBox(Err.Description, MsgBoxStyle.Information, Nothing)
            Return False
        End Try
    End Function


    ' ---------------------------------------------------
    ' GetVisible:
    ' ---------------------------------------------------
    Public Function GetVisible(ByVal Control As IRibbonControl) As Boolean
        Try
            ' On error False is returned, which hides the control from the ribbon.
            Return ThisApp.Menu.GetVisible(Control)

        Catch ex As Exception
            PrideTor.Log.WriteErr(Err)
            MsgBox(Err.Description, MsgBoxStyle.Information, Nothing)
            Return False
        End Try

    End Function

    ' ---------------------------------------------------
    ' GetLabel: Callback für Tooltipp-Übersetzung
    ' ---------------------------------------------------
    Public Function GetLabel(ByVal Control As IRibbonControl) As String
        Try
            ' On error an empty label is returned, so the control appears without text instead of
            ' failing.
            Return ThisApp.Menu.GetLabel(Control)

        Catch ex As Exception
            PrideTor.Log.WriteErr(Err)
            MsgBox(Err.Description, MsgBoxStyle.Information, Nothing)
            Return String.Empty
        End Try

    End Function
#End Region


End Class

#End Region
