Imports OLKeeper4.PrideTor
Imports Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook

Friend Class PrideTorMenu


	''' <summary>
	''' Stands in for a ribbon control, so command bar buttons reach the same menu handler as ribbon
	''' callbacks. A null or empty Id or Tag is kept as "", so callers never get Nothing from Id or
	''' Tag.
	''' </summary>
	Friend Class RibbonControl
		Implements Microsoft.Office.Core.IRibbonControl

		Private _Context As Object
		Private _Id As String = ""
		Private _Tag As String = ""

		Friend Sub New(ByVal Control As Microsoft.Office.Core.IRibbonControl)
			Me._Context = Control.Context
			If String.IsNullOrEmpty(Control.Id) = False Then Me._Id = Control.Id
			If String.IsNullOrEmpty(Control.Tag) = False Then Me._Tag = Control.Tag
		End Sub

		Friend Sub New(ByVal Context As Object, ByVal Id As String, ByVal Tag As String)
			Me._Context = Context
			If String.IsNullOrEmpty(Id) = False Then Me._Id = Id
			If String.IsNullOrEmpty(Tag) = False Then Me._Tag = Tag
		End Sub

		Public ReadOnly Property Context() As Object Implements Microsoft.Office.Core.IRibbonControl.Context
			Get
				Return Me._Context
			End Get
		End Property

		Public ReadOnly Property Id() As String Implements Microsoft.Office.Core.IRibbonControl.Id
			Get
				Return Me._Id
			End Get
		End Property

		Public ReadOnly Property Tag() As String Implements Microsoft.Office.Core.IRibbonControl.Tag
			Get
				Return Me._Tag
			End Get
		End Property
	End Class


	''' <summary>
	''' Holds one custom toolbar for one Outlook window. RemoveBar deletes the Office bar. Dispose
	''' only drops the references.
	''' </summary>
	Friend Class Commandbar
		Implements IDisposable
		Private m_ParentPtr As IOutlookWindow
		Private m_MsBar As Microsoft.Office.Core.CommandBar
		Private Const SECTION_KEY As String = "Commandbar"
		Private m_BarName As String = ""
		Private m_IsActive As Boolean
		Private _Controls As Collection
		Protected disposed As Boolean = False 'Flag: Has Dispose already been called?

		Friend Sub New(ByVal lParentPtr As IOutlookWindow)
			Me.m_ParentPtr = lParentPtr

			Me._Controls = New Collection
			Me.m_IsActive = True

		End Sub

		' Implement IDisposable.
		' Do not make this method Overridable (virtual) because a derived 
		' class should not be able to override this method.
		Public Overloads Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

		' Dispose(ByVal disposing As Boolean) executes in two distinct scenarios.
		' If disposing equals true, the method has been called directly
		' or indirectly by a user's code. Managed and unmanaged resources
		' can be disposed.
		' If disposing equals false, the method has been called by the 
		' runtime from inside the finalizer  and you should not reference 
		' other objects. Only unmanaged resources can be disposed.
		Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
			' Check to see if Dispose has already been called.
			If Not Me.disposed Then
				' If disposing equals true, dispose all managed
				' and unmanaged resources.
				If disposing Then
					Try
						' Dispose managed resources.
					Catch ex As Exception
						Log.WriteErr(Err)
					End Try

				End If

				' Release unmanaged resources. If disposing is false,
				' only the following code is executed.
				Try

				Catch ex As Exception
					Log.WriteErr(Err)
				End Try
				' The Office bar itself is not deleted here. Call RemoveBar first if it should go
				' away.
				Me.m_MsBar = Nothing
				Me._Controls = Nothing
				Me.m_ParentPtr = Nothing

				' Note that this is not thread safe.
				' Note disposing has been done.
			End If
			Me.disposed = True

		End Sub

		Friend ReadOnly Property IsInspector() As Boolean
			Get
				Return TypeOf Me.m_ParentPtr.MsWindow Is Outlook.Inspector
			End Get
		End Property

		Friend Function CreateBar() As Microsoft.Office.Core.CommandBar
			Dim CmdBars As CommandBars = Nothing
			Dim Bar As Microsoft.Office.Core.CommandBar = Nothing
			Dim BarExists As Boolean
			Try
				If Me.m_ParentPtr.IsInspector Then
					CmdBars = DirectCast(Me.m_ParentPtr.MsWindow, Outlook.Inspector).CommandBars
				Else
					CmdBars = DirectCast(Me.m_ParentPtr.MsWindow, Outlook.Explorer).CommandBars
				End If
				' A bar whose name starts with the menu's command bar name, ignoring case, is
				' reused. Its saved position is not applied again in that case.
				For Each Bar In CmdBars
					If Bar.Name.StartsWith(ThisApp.Menu.CommandbarName, StringComparison.OrdinalIgnoreCase) Then
						BarExists = True
						Me.m_BarName = Bar.Name
						Me.m_IsActive = True
						Exit For
					End If
				Next
				If Not BarExists Then
					Me.m_BarName = ThisApp.DisplayName & PrideTorOutlook.GetNextKey
					' The fourth argument makes the bar temporary, so Office does not keep it
					' after the session. Its place comes only from LoadPosition.
					Bar = CmdBars.Add(Me.m_BarName, MsoBarPosition.msoBarTop, , True)
					LoadPosition(Bar)
				End If
				Me.m_MsBar = Bar
				' The explorer setting also decides visibility in inspector windows.
				Bar.Visible = ThisApp.Settings.ShowExplorerCommandbar

				Dim Controls As Collection = ThisApp.Menu.GetControls(Me)
				For Each hCtrl As IControl In Controls
					hCtrl.Create(Bar)
					Me._Controls.Add(hCtrl)
				Next
			Catch
				Log.WriteErr(Err)
			End Try
			Return Bar
		End Function

		Friend ReadOnly Property MsBar() As Microsoft.Office.Core.CommandBar
			Get
				Return Me.m_MsBar
			End Get
		End Property

		Friend Property IsActive() As Boolean
			Get
				Return Me.m_IsActive
			End Get
			Set(ByVal Value As Boolean)
				Me.m_IsActive = Value
			End Set
		End Property

		Default Friend ReadOnly Property Control(ByVal Index As Integer) As IControl
			Get
				' Collection is 1-based. An Index above Count returns Nothing instead of throwing.
				If _Controls.Count >= Index Then
					Return DirectCast(_Controls.Item(Index), IControl)
				Else
					Return Nothing
				End If
			End Get
		End Property

		Default Friend ReadOnly Property Control(ByVal Key As String) As IControl
			Get
				If _Controls.Contains(Key) Then
					Return DirectCast(_Controls.Item(Key), IControl)
				Else
					Return Nothing
				End If
			End Get
		End Property

		Friend ReadOnly Property Parent() As IOutlookWindow
			Get
				Return Me.m_ParentPtr
			End Get
		End Property

		Private Function GetRegistryKey() As String
			Dim RegistryKey As String
			' Explorer and inspector bars keep separate positions, under "e_Commandbar" and
			' "i_Commandbar".
			If Me.Parent.IsInspector = False Then
				RegistryKey = "e_" & SECTION_KEY
			Else
				RegistryKey = "i_" & SECTION_KEY
			End If
			Return RegistryKey
		End Function

		Private Sub LoadPosition(ByVal Bar As Microsoft.Office.Core.CommandBar)
			Try
				Dim Arr() As String
				' The stored value holds Position, Left and RowIndex, separated by NUL characters.
				' For example, 1, 120 and 2 are saved as "1" & NUL & "120" & NUL & "2", which
				' splits into three parts with UBound 2.
				Dim Reg As Byte() = DirectCast(Registry.CurrentUser.AppSettings.GetValue(GetRegistryKey()), Byte())
				If Reg IsNot Nothing Then
					Dim Value As String = Convert.ByteToString(Reg)
					' Length is used as a Boolean, so an empty stored string applies nothing.
					If Value.Length Then
						Arr = Split(Value, vbNullChar)
						' Any other field count is ignored, and the bar keeps Office's default
						' place.
						If UBound(Arr) <> 2 Then
							Exit Sub
						Else
							Bar.Position = CInt(Arr(0))
							Bar.Left = CInt(Arr(1))
							Bar.RowIndex = CInt(Arr(2))
						End If
					End If
				End If
			Catch ex As Exception
				Log.WriteErr(Err)
			End Try
		End Sub

		Private Sub SavePosition(ByVal Bar As Microsoft.Office.Core.CommandBar)
			Try
				If Bar IsNot Nothing Then
					Dim Value As String
					Value = CStr(Bar.Position) & vbNullChar
					Value = Value & CStr(Bar.Left) & vbNullChar
					Value = Value & CStr(Bar.RowIndex)
					Dim Reg As Byte() = Convert.StringToByte(Value)
					Registry.CurrentUser.AppSettings.SetValue(GetRegistryKey(), Reg)
				End If
			Catch ex As Exception
				Log.WriteErr(Err)
			End Try
		End Sub

		Friend Sub RemoveBar(ByVal Bars As Microsoft.Office.Core.CommandBars)
			Try
				Dim Bar As Microsoft.Office.Core.CommandBar
				Dim Ctrl As IDisposable
				' The position is read before the bar is deleted. Afterwards it can no longer be
				' read.
				SavePosition(Me.m_MsBar)
				If Bars Is Nothing Then
					Bar = Me.m_MsBar
				Else
					' When a CommandBars collection is given, the bar is found again by the name
					' stored in CreateBar.
					Bar = Bars.Item(Me.m_BarName)
				End If
				RemoveAllControlsAndDeleteBar(Bar)
				If Me._Controls IsNot Nothing AndAlso Me._Controls.Count > 0 Then
					For Each Ctrl In Me._Controls
						Ctrl.Dispose()
					Next
				End If
			Catch
			Finally
				Me._Controls = New Collection
				Me.m_MsBar = Nothing
			End Try
		End Sub

		Private Sub RemoveAllControlsAndDeleteBar(ByRef Bar As Microsoft.Office.Core.CommandBar)
			Try
				If Bar IsNot Nothing Then
					Dim lControls As CommandBarControls = Bar.Controls
					If lControls IsNot Nothing Then
						' Controls are deleted from the last index to the first, because each
						' deletion shifts the indexes of the later ones.
						For i As Integer = lControls.Count To 1 Step -1
							lControls.Item(i).Delete(False)
						Next
					End If
					Bar.Delete()
					' Bar is ByRef, so the caller's variable is cleared too.
					Bar = Nothing
				End If
			Catch ex As Exception
				Log.WriteErr(Err)
			End Try
		End Sub
	End Class

	''' <summary>
	''' A toolbar button whose clicks are passed to ThisApp.Menu.ButtonClick.
	''' </summary>
	Friend Class Button
		Implements IDisposable, PrideTorMenu.IControl

		Private m_ParentPtr As Commandbar
		Private _MyControl As RibbonControl
		Private WithEvents _MsoControl As CommandBarButton
		Private Const _Type As MsoControlType = MsoControlType.msoControlButton
		Private _Name As String = ""
		Private _BeginGroup As Boolean
		Private _Style As MsoButtonStyle
		Private _TagCaption As Integer
		Private _TagTooltip As Integer
		Protected disposed As Boolean = False 'Flag: Has Dispose already been called?

		Friend Sub New(ByVal lParentPtr As Commandbar, ByVal Name As String, ByVal BeginGroup As Boolean, ByVal TagCaption As Integer, Optional ByVal TagTooltip As Integer = 0, Optional ByVal Style As MsoButtonStyle = Microsoft.Office.Core.MsoButtonStyle.msoButtonCaption)
			Me.m_ParentPtr = lParentPtr
			Me._Name = Name
			Me._BeginGroup = BeginGroup
			Me._Style = Style
			Me._TagCaption = TagCaption
			Me._TagTooltip = TagTooltip
			' The menu handler receives the parent window as Context and the button name as Id.
			' Tag is always empty.
			Me._MyControl = New RibbonControl(Me.m_ParentPtr.Parent.MsWindow, Me._Name, "")
		End Sub

		' Implement IDisposable.
		' Do not make this method Overridable (virtual) because a derived 
		' class should not be able to override this method.
		Public Overloads Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

		' Dispose(ByVal disposing As Boolean) executes in two distinct scenarios.
		' If disposing equals true, the method has been called directly
		' or indirectly by a user's code. Managed and unmanaged resources
		' can be disposed.
		' If disposing equals false, the method has been called by the 
		' runtime from inside the finalizer  and you should not reference 
		' other objects. Only unmanaged resources can be disposed.
		Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
			' Check to see if Dispose has already been called.
			If Not Me.disposed Then
				' If disposing equals true, dispose all managed
				' and unmanaged resources.
				If disposing Then
					Try
						' Dispose managed resources.
						Me.m_ParentPtr = Nothing
					Catch ex As Exception
						Log.WriteErr(Err)
					End Try
				End If

				' Release unmanaged resources. If disposing is false,
				' only the following code is executed.
				Me._MsoControl = Nothing

				' Note that this is not thread safe.
				' Note disposing has been done.
			End If
			Me.disposed = True

		End Sub

		Private Sub ButtonClick(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles _MsoControl.Click
			Try
				Dim Bar As Commandbar = Me.m_ParentPtr
				' Clicks are ignored while the owning bar is marked inactive.
				If Bar.IsActive = False Then Exit Sub 'Commandbar already processed?

				Dim WindowObject As Object
				Dim Window As IOutlookWindow = Bar.Parent
				WindowObject = Window.MsWindow

				ThisApp.Menu.ButtonClick(_MyControl, CancelDefault)
			Catch ex As Exception
				Log.WriteErr(Err)
				' Errors are logged and also shown to the user.
				MsgBox(Err.Description, MsgBoxStyle.Information)
			End Try
		End Sub


		Friend Sub Create(ByVal Bar As Microsoft.Office.Core.CommandBar) Implements IControl.Create
			' The tag combines the bar name and the button name. This lets FindControl find this
			' button again on a reused bar.
			Dim TagValue As String = Bar.Name & "_" & _Name

			Try
				Me._MsoControl = DirectCast(Bar.FindControl(, , TagValue), CommandBarButton)
			Catch ex As Exception
			End Try

			Try
				' An existing button is reused as it is, and its caption, tooltip and style are
				' not set again. Assigning it still hooks up Click.
				If Me._MsoControl Is Nothing Then
					Me._MsoControl = DirectCast(Bar.Controls.Add(MsoControlType.msoControlButton, , TagValue, , True), CommandBarButton)
					' A resource id of 0 leaves the caption unset.
					If _TagCaption <> 0 Then
						Me._MsoControl.Caption = ThisApp.Menu.GetResource(_TagCaption)
					End If
					If _TagTooltip <> 0 Then
						Me._MsoControl.TooltipText = ThisApp.Menu.GetResource(_TagTooltip)
					End If
					Me._MsoControl.Tag = TagValue
					Me._MsoControl.BeginGroup = Me._BeginGroup
					Me._MsoControl.Style = Me._Style
					Me._MsoControl.Visible = True
				End If
			Catch ex As Exception
				Log.WriteErr(Err)
			End Try
		End Sub


		Friend ReadOnly Property Name() As String
			Get
				Return Me._Name
			End Get
		End Property

		Friend Property Enabled() As Boolean
			Get
				' Before Create, or after Dispose, the getters return False and the setters do
				' nothing.
				Return Me._MsoControl IsNot Nothing AndAlso Me._MsoControl.Enabled
			End Get
			Set(ByVal Value As Boolean)
				If Me._MsoControl IsNot Nothing Then Me._MsoControl.Enabled = Value
			End Set
		End Property

		Public Property Visible() As Boolean Implements IControl.Visible
			Get
				Return Me._MsoControl IsNot Nothing AndAlso Me._MsoControl.Visible
			End Get
			Set(ByVal Value As Boolean)
				If Me._MsoControl IsNot Nothing Then Me._MsoControl.Visible = Value
			End Set
		End Property
	End Class

	Friend Interface IControl
		Property Visible() As Boolean
		Sub Create(ByVal Bar As Microsoft.Office.Core.CommandBar)
	End Interface
End Class
