' Stand-in for the Office library (Microsoft.Office.Core): the ribbon interfaces, the command bars
' that Outlook before 2010 shows as toolbars, the language settings and the COM add-in list.
' Office is not on this machine; a bar here is a ToolStrip on the stand-in explorer window.
Imports System.Windows.Forms

Namespace Microsoft.Office.Core

  Public Enum MsoBarPosition
    msoBarLeft = 0
    msoBarTop = 1
    msoBarRight = 2
    msoBarBottom = 3
    msoBarFloating = 4
  End Enum

  Public Enum MsoControlType
    msoControlButton = 1
  End Enum

  Public Enum MsoButtonStyle
    msoButtonAutomatic = 0
    msoButtonIcon = 1
    msoButtonCaption = 2
    msoButtonIconAndCaption = 3
  End Enum

  Public Enum MsoAppLanguageID
    msoLanguageIDUI = 2
  End Enum

  Public Interface IRibbonUI
    Sub Invalidate()
    Sub InvalidateControl(ByVal ControlID As String)
  End Interface

  Public Interface IRibbonControl
    ReadOnly Property Context() As Object
    ReadOnly Property Id() As String
    ReadOnly Property Tag() As String
  End Interface

  Public Interface IRibbonExtensibility
    Function GetCustomUI(ByVal RibbonID As String) As String
  End Interface

  Public Class LanguageSettings
    ''' <summary>The UI language: the setting OUTLOOK_STANDIN_LANGUAGE, default 1031.</summary>
    Public Function LanguageID(ByVal Id As MsoAppLanguageID) As Integer
      Dim Value As String = Environment.GetEnvironmentVariable("OUTLOOK_STANDIN_LANGUAGE")
      If String.IsNullOrEmpty(Value) Then Return 1031
      Return CInt(Value)
    End Function
  End Class

  Public Class COMAddIn
    Public Property Description As String = ""
    Public Property Connect As Boolean
  End Class

  Public Class COMAddIns
    Inherits StandInCollection(Of COMAddIn)
  End Class

  Public Class CommandBars
    Inherits StandInCollection(Of CommandBar)

    ''' <summary>Raised when the user shows or hides a bar.</summary>
    Public Event OnUpdate()

    Private ReadOnly _Host As Control

    Public Sub New(ByVal Host As Control)
      _Host = Host
    End Sub

    Public Function Add(Optional ByVal Name As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal MenuBar As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBar
      Dim Bar As New CommandBar(Me, CStr(Name))
      List.Add(Bar)
      _Host.Controls.Add(Bar.Strip)
      If Position IsNot Nothing Then Bar.Position = CType(Position, MsoBarPosition)
      Return Bar
    End Function

    Default Public Overloads ReadOnly Property Item(ByVal Name As String) As CommandBar
      Get
        Return List.Find(Function(b) String.Equals(b.Name, Name, StringComparison.OrdinalIgnoreCase))
      End Get
    End Property

    Friend Sub Remove(ByVal Bar As CommandBar)
      List.Remove(Bar)
      _Host.Controls.Remove(Bar.Strip)
    End Sub

    Friend Sub RaiseUpdate()
      RaiseEvent OnUpdate()
    End Sub
  End Class

  Public Class CommandBar
    Private ReadOnly _Parent As CommandBars
    Private _Position As MsoBarPosition = MsoBarPosition.msoBarTop
    Private _Visible As Boolean = True

    ''' <summary>The bar as the user sees it; its menu lets the user hide it.</summary>
    Public ReadOnly Strip As New ToolStrip
    Public ReadOnly Property Name As String
    Public ReadOnly Property Controls As CommandBarControls
    Public Property Left As Integer
    Public Property RowIndex As Integer

    Friend Sub New(ByVal Parent As CommandBars, ByVal Name As String)
      _Parent = Parent
      Me.Name = Name
      Controls = New CommandBarControls(Me)
      Strip.Name = Name
      Strip.Dock = DockStyle.Top
      Strip.ContextMenuStrip = New ContextMenuStrip
      Strip.ContextMenuStrip.Items.Add("Hide", Nothing, Sub() HideByUser())
    End Sub

    Public Property Position As MsoBarPosition
      Get
        Return _Position
      End Get
      Set(ByVal value As MsoBarPosition)
        _Position = value
        Select Case value
          Case MsoBarPosition.msoBarLeft : Strip.Dock = DockStyle.Left
          Case MsoBarPosition.msoBarRight : Strip.Dock = DockStyle.Right
          Case MsoBarPosition.msoBarBottom : Strip.Dock = DockStyle.Bottom
          Case Else : Strip.Dock = DockStyle.Top
        End Select
      End Set
    End Property

    Public Property Visible As Boolean
      Get
        Return _Visible
      End Get
      Set(ByVal value As Boolean)
        _Visible = value
        Strip.Visible = value
      End Set
    End Property

    ''' <summary>What the user's Hide does: the bar goes and Office raises OnUpdate.</summary>
    Public Sub HideByUser()
      Visible = False
      _Parent.RaiseUpdate()
    End Sub

    Public Function FindControl(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Tag As Object = Nothing, Optional ByVal Visible As Object = Nothing, Optional ByVal Recursive As Object = Nothing) As CommandBarControl
      Return Controls.List.Find(Function(c) Tag Is Nothing OrElse c.Tag = CStr(Tag))
    End Function

    Public Sub Delete()
      _Parent.Remove(Me)
    End Sub
  End Class

  Public Class CommandBarControls
    Inherits StandInCollection(Of CommandBarControl)
    Private ReadOnly _Bar As CommandBar

    Friend Sub New(ByVal Bar As CommandBar)
      _Bar = Bar
    End Sub

    Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
      Dim Ctrl As New CommandBarButton(Me)
      List.Add(Ctrl)
      _Bar.Strip.Items.Add(Ctrl.Button)
      Return Ctrl
    End Function

    Friend Sub Remove(ByVal Ctrl As CommandBarControl)
      List.Remove(Ctrl)
      _Bar.Strip.Items.Remove(Ctrl.Button)
    End Sub
  End Class

  Public Class CommandBarControl
    Private ReadOnly _Parent As CommandBarControls
    Public ReadOnly Button As New ToolStripButton

    Friend Sub New(ByVal Parent As CommandBarControls)
      _Parent = Parent
    End Sub

    Public Property Tag As String = ""
    Public Property BeginGroup As Boolean

    Public Property Caption As String
      Get
        Return Button.Text
      End Get
      Set(ByVal value As String)
        Button.Text = value
      End Set
    End Property

    Public Property TooltipText As String
      Get
        Return Button.ToolTipText
      End Get
      Set(ByVal value As String)
        Button.ToolTipText = value
      End Set
    End Property

    Public Property Visible As Boolean
      Get
        Return Button.Available
      End Get
      Set(ByVal value As Boolean)
        Button.Available = value
      End Set
    End Property

    Public Property Enabled As Boolean
      Get
        Return Button.Enabled
      End Get
      Set(ByVal value As Boolean)
        Button.Enabled = value
      End Set
    End Property

    Public Sub Delete(Optional ByVal Temporary As Object = Nothing)
      _Parent.Remove(Me)
    End Sub
  End Class

  Public Class CommandBarButton
    Inherits CommandBarControl

    Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

    Public Property Style As MsoButtonStyle

    Friend Sub New(ByVal Parent As CommandBarControls)
      MyBase.New(Parent)
      AddHandler Button.Click, Sub() RaiseEvent Click(Me, False)
    End Sub
  End Class

End Namespace
