Option Explicit On

Imports System.Windows.Forms

Partial Class PrideTor

  ''' <summary>
  ''' Sets form and control texts from numeric resource ids stored in each control's Tag.
  ''' </summary>
  Friend Class Controls
    'Label Control
    Friend Shared Sub LabelControls(ByVal F As IControlResource)
      Dim c As Control
      Dim oForm As Form

      ' The form's Tag and each control's Tag must hold a number or nothing; non-numeric tags
      ' request resource 0. An empty resource text leaves the existing text unchanged.
      oForm = F.Formular
      Try

        Dim ObjTxt As String
        ObjTxt = F.GetResource(GetTagValue(CStr(oForm.Tag)))
        If ObjTxt.Length > 0 Then oForm.Text = ObjTxt
        ' One Try surrounds the whole loop, so the first failing control stops the labelling of
        ' every control after it.
        For Each c In oForm.Controls
          ' Grids are recognised by type name only and handled through late binding.
          If TypeName(c) <> "C1FlexGridClassic" Then
            ObjTxt = F.GetResource(GetTagValue(CStr(c.Tag)))
            If ObjTxt.Length Then c.Text = ObjTxt

            If c.Controls.Count Then
              LabelControl(F, c.Controls)
            End If
          Else
            LabelGridColumns(F, c)
          End If
        Next
      Catch ex As Exception : End Try

    End Sub
    'c1FlexGridClassic
    Private Shared Sub LabelControl(ByVal F As IControlResource, ByVal Controls As Control.ControlCollection)
      Dim c As Control
      Dim sText As String
      ' Same rules as LabelControls, applied recursively to nested containers.
      Try

        For Each c In Controls
          If TypeName(c) <> "C1FlexGridClassic" Then
            sText = F.GetResource(GetTagValue(CStr(c.Tag)))

            If sText.Length Then c.Text = sText

            If c.Controls.Count Then
              LabelControl(F, c.Controls)
            End If
          Else
            LabelGridColumns(F, c)
          End If
        Next
      Catch ex As Exception
      End Try
    End Sub

    ''' <summary>
    ''' The grid Tag is a comma list of resource ids, one per column starting at column 0, e.g.
    ''' "12,0,14". Each resolved id becomes the row 0 text of its column. Non-numeric entries
    ''' leave that header unchanged.
    ''' </summary>
    Friend Shared Sub LabelGridColumns(ByVal F As IControlResource, ByVal fg As Object)
      Dim sTags() As String
      Dim tgs As String
      Dim i As Integer

      Try
        tgs = CStr(fg.Tag)
        If tgs IsNot Nothing Then
          sTags = tgs.Split(","c)
          For i = 0 To sTags.Length - 1
            If IsNumeric(sTags(i)) Then
              fg.TextMatrix(0, i) = F.GetResource(CInt(sTags(i)))
            End If
          Next
        End If
      Catch ex As Exception
      End Try
    End Sub

    ''' <summary>
    ''' The Tag is a comma list: "0" adds an empty item, other numbers add the resource text, and
    ''' non-numeric entries are skipped. Items are appended, so calling this twice lists them
    ''' twice.
    ''' </summary>
    Friend Shared Sub LabelCombobox(ByVal F As IControlResource, ByVal c As ComboBox)
      Dim sTags() As String
      Dim tgs As String
      Dim i As Integer

      Try
        tgs = CStr(c.Tag)
        If tgs IsNot Nothing Then
          sTags = tgs.Split(","c)
          For i = 0 To sTags.Length - 1
            If sTags(i) = "0" Then
              c.Items.Add("")
            ElseIf IsNumeric(sTags(i)) Then
              c.Items.Add(F.GetResource(CInt(sTags(i))))
            End If
          Next
        End If
      Catch ex As Exception
      End Try
    End Sub

    ''' <summary>
    ''' Builds the grid column's drop-down list with entries joined by "|", where "0" becomes a
    ''' single space. Non-numeric entries are kept as literal text, e.g. "0,5,Other" becomes "
    ''' |&lt;text 5&gt;|Other".
    ''' </summary>
    Friend Shared Sub LabelGridCombo(ByVal F As IControlResource, ByVal fg As Object, ByVal Col As Integer, ByVal Tag As String)
      Dim aList() As String
      Dim tgs As String
      Dim i As Integer

      If Tag IsNot Nothing Then
        Try

          aList = Tag.Split(","c)
          For i = 0 To aList.Length - 1
            If aList(i) = "0" Then
              aList(i) = " "
            ElseIf IsNumeric(aList(i)) Then
              aList(i) = F.GetResource(CInt(aList(i)))
            End If
          Next
          tgs = String.Join("|", aList)
          fg.ColComboList(Col) = tgs

        Catch ex As Exception
        End Try
      End If
    End Sub

    ''' <summary>
    ''' Non-numeric or empty tags map to resource id 0.
    ''' </summary>
    Private Shared Function GetTagValue(ByVal Value As String) As Integer
      If IsNumeric(Value) Then
        Return CInt(Value)
      Else
        Return 0
      End If
    End Function

  End Class

End Class

Partial Class PrideTor
  ''' <summary>
  ''' Variant that reads a ControlDescription or GridColDescription object from Tag instead of a
  ''' number, and also sets tooltips.
  ''' </summary>
  Friend Class ControlsTT

    'Label Control
    Friend Shared Sub LabelControls(ByVal F As IControlResource, ByVal tp As ToolTip)
      Try
        Dim oForm As Form = F.Formular()
        Dim cd As ControlsTT.ControlDescription
        ' Tag must be Nothing or a ControlDescription. Any other object throws here, and the
        ' form stays unlabelled.
        cd = CType(oForm.Tag, ControlsTT.ControlDescription)
        ' Caption 0 keeps the designer text. CaptionParams fill the {0}, {1} placeholders of the
        ' resource text.
        If cd IsNot Nothing AndAlso cd.Caption Then
          Dim s As String = F.GetResource(cd.Caption)
          If cd.CaptionParams Is Nothing Then
            oForm.Text = s
          Else
            oForm.Text = String.Format(s, cd.CaptionParams)
          End If
        End If
        LabelControl(F, oForm.Controls, tp)
      Catch ex As Exception
      End Try
    End Sub
    'c1FlexGridClassic   
    Private Shared Sub LabelControl(ByVal F As IControlResource, ByVal Controls As Control.ControlCollection, ByVal tp As ToolTip)
      Dim s As String = ""
      Dim cd As ControlsTT.ControlDescription
      Try
        For Each c As Control In Controls
          Dim t As String = TypeName(c)
          ' Type names must match exactly, so a control derived from ComboBox takes the generic
          ' branch.
          If t = "ComboBox" Then
            LabelComboBox(F, CType(c, ComboBox), tp)
          ElseIf t = "C1FlexGridClassic" Then
            LabelGridColumns(F, c, tp)
          Else
            ' A Tag of any other type throws here, which ends the loop for the remaining
            ' siblings.
            cd = CType(c.Tag, ControlsTT.ControlDescription)
            If cd IsNot Nothing Then
              If cd.Caption Then
                s = F.GetResource(cd.Caption)
                If cd.CaptionParams Is Nothing Then
                  c.Text = s
                Else
                  c.Text = String.Format(s, cd.CaptionParams)
                End If
                ' The tooltip is applied only when a caption id is also set.
                If cd.ToolTip Then
                  tp.SetToolTip(c, F.GetResource(cd.ToolTip))
                End If
              End If
              ' Children are visited only when the container itself carries a
              ' ControlDescription.
              If c.Controls.Count Then
                LabelControl(F, c.Controls, tp)
              End If
            End If
          End If
        Next
      Catch ex As Exception
      End Try
    End Sub

    ''' <summary>
    ''' Sets the tooltip for the whole grid, then row 0 of column i gets Caption(i). An id of 0
    ''' leaves that header unchanged.
    ''' </summary>
    Friend Shared Sub LabelGridColumns(ByVal F As IControlResource, ByVal fg As Object, ByVal tp As ToolTip)
      Dim gd As ControlsTT.GridColDescription
      Try
        gd = CType(fg.Tag, ControlsTT.GridColDescription)
        If gd IsNot Nothing Then
          If gd.ToolTip Then
            tp.SetToolTip(fg, F.GetResource(gd.ToolTip))
          End If
          For i = 0 To gd.Caption.Length - 1
            If gd.Caption(i) Then
              fg.TextMatrix(0, i) = F.GetResource(gd.Caption(i))
            End If
          Next
        End If
      Catch ex As Exception
      End Try
    End Sub

    ''' <summary>
    ''' Caption ids become items in order, with 0 giving an empty item. Items are appended to
    ''' whatever the box already holds.
    ''' </summary>
    Friend Shared Sub LabelComboBox(ByVal F As IControlResource, ByVal c As ComboBox, ByVal tp As ToolTip)
      Dim gd As ControlsTT.GridColDescription
      Try
        gd = CType(c.Tag, ControlsTT.GridColDescription)
        If gd IsNot Nothing Then
          If gd.ToolTip Then
            tp.SetToolTip(c, F.GetResource(gd.ToolTip))
          End If
          For i = 0 To gd.Caption.Length - 1
            If gd.Caption(i) = 0 Then
              c.Items.Add("")
            Else
              c.Items.Add(F.GetResource(gd.Caption(i)))
            End If
          Next
        End If
      Catch ex As Exception
      End Try
    End Sub

    ''' <summary>
    ''' All delays are in milliseconds.
    ''' </summary>
    Friend Shared Function CreateToolTip(Optional ByVal AutoPopDelay As Integer = 5000, Optional ByVal InitialDelay As Integer = 500, Optional ByVal ReshowDelay As Integer = 500, Optional ByVal ShowAlways As Boolean = False, Optional ByVal IsBallon As Boolean = False) As ToolTip
      Dim tp As New System.Windows.Forms.ToolTip
      tp.AutoPopDelay = AutoPopDelay
      tp.InitialDelay = InitialDelay
      tp.ReshowDelay = ReshowDelay
      tp.ShowAlways = ShowAlways
      tp.IsBalloon = IsBallon

      Return tp

    End Function

  End Class
End Class
