' Switches the UI language of open Windows Forms at run time between the two LanguageEnum values.
' It sets the thread's UI culture and then reapplies each form's localized designer resources
' through ComponentResourceManager. The SysLanguage setter is the entry point: it stores the
' choice, runs each visible open form through SetLanguage, raises FormLanguageChange, and only
' then updates CurrentLanguage. SetLanguage hands the form to the recursive ApplyResouce
' overloads, which descend through child controls, tool strips, menu items, grid columns and combo
' box items and look each one up by its Name.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading

Public Class Language
    ''' <summary>
    ''' Raised from the SysLanguage setter after the visible forms are relocalized but before
    ''' CurrentLanguage is updated, so handlers that read CurrentLanguage still see the old value.
    ''' </summary>
    Public Shared Event FormLanguageChange(ByVal OldLanguage As LanguageEnum, ByVal NewLanguage As LanguageEnum)
    Private Shared Sub OnFormLanguageChange(OldLanguage As LanguageEnum, NewLanguage As LanguageEnum)
        RaiseEvent FormLanguageChange(OldLanguage, NewLanguage)
    End Sub

    Public Enum LanguageEnum As Byte
        中文 = &H0
        英文 = &H1
    End Enum

    ''' <summary>
    ''' Last language applied through the SysLanguage setter; starts as Chinese and is reset to
    ''' Chinese when the stored byte is out of range.
    ''' </summary>
    Public Shared CurrentLanguage As LanguageEnum = LanguageEnum.中文

    ''' <summary>
    ''' True only while the SysLanguage setter runs its form loop and raises the event.
    ''' </summary>
    Private Shared MyChanging As Boolean
    Public Shared ReadOnly Property Changing As Boolean
        Get
            Return MyChanging
        End Get
    End Property
    Public Shared Property SysLanguage As LanguageEnum
        Get
            ' The language is persisted as one byte in PLC.SaveBase; a value above 1 is not a
            ' LanguageEnum member, so it is rewritten as 0 (Chinese) and CurrentLanguage follows.
            Dim id As Byte = (PLC.SaveBase.ReadByte(7625183))
            If id > 1 Then
                id = 0
                PLC.SaveBase.Write(7625183, id)
                Language.CurrentLanguage = CType(id, LanguageEnum)
            End If
            Return CType(id, LanguageEnum)
        End Get
        Set(value As LanguageEnum)
            ' Compares against CurrentLanguage, not the stored byte, so setting the language
            ' already applied does nothing, not even a save.
            If value = CurrentLanguage Then Exit Property
            MyChanging = True
            ' The byte is written only when PLC.Master is False; otherwise the forms still change
            ' but the stored value stays as it was.
            If Not PLC.Master Then
                PLC.SaveBase.Write(7625183, CByte(value))
            End If
            ' Hidden forms are skipped and keep their old text until another call relocalizes
            ' them.
            For Each a As Form In Application.OpenForms
                If a.Visible Then SetLanguage(value, a)
            Next
            OnFormLanguageChange(CurrentLanguage, value)
            CurrentLanguage = value
            MyChanging = False
        End Set
    End Property
    Public Shared Function SetLanguage(Language1 As LanguageEnum, frm As Form) As Boolean
        Try
            Select Case Language1
                Case LanguageEnum.英文
                    ' ComponentResourceManager picks satellite resources by the current thread's
                    ' UI culture, so the culture must be set before ApplyResources; it stays set
                    ' on the thread after the call.
                    Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-us")
                Case Else
                    Thread.CurrentThread.CurrentUICulture = New CultureInfo("zh-cn")
            End Select
            ' Resources are looked up for the form's own type and keyed by control Name; "$this"
            ' is the designer key for the form itself, applied after its children.
            Dim res As New ComponentResourceManager(frm.[GetType]())
            frm.SuspendLayout()
            ApplyResouce(frm, res)
            res.ApplyResources(frm, "$this")
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            ' Runs on both success and failure; False defers the layout pass.
            frm.ResumeLayout(False)
        End Try
    End Function
    ''' <summary>
    ''' Same as the overload above, but takes the language from SysLanguage, which reads the stored
    ''' byte on each call and may reset it to Chinese.
    ''' </summary>
    Public Shared Function SetLanguage(frm As Form) As Boolean
        Try
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-us")
                Case Else
                    Thread.CurrentThread.CurrentUICulture = New CultureInfo("zh-cn")
            End Select
            Dim res As New ComponentResourceManager(frm.[GetType]())
            frm.SuspendLayout()
            ApplyResouce(frm, res)
            res.ApplyResources(frm, "$this")
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            frm.ResumeLayout(False)
        End Try
    End Function

    ''' <summary>
    ''' Leaves the thread culture unchanged, so it localizes into whatever culture the caller last
    ''' set, using resources of the control's own type rather than the hosting form's.
    ''' </summary>
    Public Shared Function SetLanguage(UserControl As UserControl) As Boolean
        Try
            Dim res As New ComponentResourceManager(UserControl.[GetType]())
            UserControl.SuspendLayout()
            ApplyResouce(UserControl, res)
            res.ApplyResources(UserControl, "$this")
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            UserControl.ResumeLayout(False)
            ' Unlike the form overloads, forces an immediate layout pass after resuming.
            UserControl.PerformLayout()
        End Try
    End Function

    Private Shared Sub ApplyResouce(ByVal control As Control, res As ComponentResourceManager)
        ' Each child is processed in its own Try, so one failing control does not stop its
        ' siblings.
        For Each a As Control In control.Controls
            Try
                If TypeOf a Is UserControl Then
                    SetLanguage(CType(a, UserControl))
                Else

                    ' A container first gets its strip or grid columns handled, then its children
                    ' recursively with the same resource manager, then its own properties.
                    If a.HasChildren Then
                        Try
                            a.SuspendLayout()

                            Select Case True
                                ' ContextMenuStrip is tested before ToolStrip because it is also a
                                ' ToolStrip; the cast selects the matching overload.
                                Case TypeOf a Is ContextMenuStrip OrElse a.GetType.IsSubclassOf(GetType(ContextMenuStrip))
                                    ApplyResouce(CType(a, ContextMenuStrip), res)
                                Case TypeOf a Is ToolStrip OrElse a.GetType.IsSubclassOf(GetType(ToolStrip))
                                    ApplyResouce(CType(a, ToolStrip), res)
                                Case TypeOf a Is DataGridView OrElse a.GetType.IsSubclassOf(GetType(DataGridView))
                                    With CType(a, DataGridView)
                                        For i As Integer = 0 To .ColumnCount - 1
                                            ' Grid columns are not in Controls, so each one is
                                            ' localized by its Name.
                                            res.ApplyResources(.Columns(i), .Columns(i).Name)
                                        Next
                                    End With
                            End Select
                            ApplyResouce(a, res)
                            res.ApplyResources(a, a.Name)
                        Catch ex As Exception
                            Debug.WriteLine(ex.ToString)
                        Finally
                            a.ResumeLayout(False)
                            a.PerformLayout()
                        End Try
                    Else

                        Select Case True
                            Case TypeOf a Is ContextMenuStrip OrElse a.GetType.IsSubclassOf(GetType(ContextMenuStrip))
                                ApplyResouce(CType(a, ContextMenuStrip), res)
                            Case TypeOf a Is ToolStrip OrElse a.GetType.IsSubclassOf(GetType(ToolStrip))
                                ApplyResouce(CType(a, ToolStrip), res)
                            ' ApplyResources does not set combo box items, so each item is read by
                            ' key: for a combo named cb, item 0 reads cb_Text, item 1 reads
                            ' cb_Text1 and item 2 reads cb_Text2.
                            Case TypeOf a Is ComboBox OrElse a.GetType.IsSubclassOf(GetType(ComboBox))
                                With CType(a, ComboBox)
                                    Dim cnt As Integer = .Items.Count
                                    If cnt > 0 Then
                                        For i As Integer = 0 To cnt - 1
                                            Dim lang As String
                                            If i = 0 Then
                                                lang = res.GetString(.Name & "_Text")
                                            Else
                                                lang = res.GetString(.Name & "_Text" & i)
                                            End If
                                            ' GetString returns Nothing for a missing key, which
                                            ' leaves that item's text unchanged.
                                            If lang IsNot Nothing Then .Items(i) = lang
                                        Next
                                    End If
                                End With
                            Case Else
                                res.ApplyResources(a, a.Name)
                        End Select
                    End If

                End If
            Catch ex As Exception
                Debug.WriteLine(ex.ToString)
            End Try

        Next
    End Sub
    Private Shared Sub ApplyResouce(ByVal toolstrip As ToolStrip, res As ComponentResourceManager)
        If toolstrip.Items.Count > 0 Then
            For Each a As ToolStripItem In toolstrip.Items
                ApplyResouce(a, res)
                ' Tooltips mirror the localized text of each top-level item.
                a.ToolTipText = a.Text
            Next
        End If
    End Sub
    Private Shared Sub ApplyResouce(ByVal item As ToolStripItem, res As ComponentResourceManager)
        res.ApplyResources(item, item.Name)
        item.ToolTipText = item.Text

        ' Recurses through drop-down submenus so that nested menu items are localized too.
        If item.GetType.IsSubclassOf(GetType(ToolStripDropDownItem)) Then
            Dim a = CType(item, ToolStripDropDownItem)
            If a.DropDownItems.Count > 0 Then
                For Each a1 As ToolStripItem In a.DropDownItems
                    ApplyResouce(a1, res)
                Next
            End If
        End If


    End Sub

    ''' <summary>
    ''' Same walk as the ToolStrip overload, but declared Friend, so code elsewhere in the assembly
    ''' can call it directly.
    ''' </summary>
    Friend Shared Sub ApplyResouce(ContextMenuStrip As ContextMenuStrip, res As ComponentResourceManager)
        If ContextMenuStrip.Items.Count > 0 Then
            For Each a As ToolStripItem In ContextMenuStrip.Items
                ApplyResouce(a, res)
                a.ToolTipText = a.Text
            Next
        End If
    End Sub
End Class
