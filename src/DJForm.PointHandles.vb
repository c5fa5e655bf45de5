' Turns each dispensing step into markers on the image viewer and a command block in PLC data
' memory, and handles viewer, grid and copy-menu events. AddPoint places a step's coordinates,
' scaled by 100, in the words after OperationAddr and writes a type code into OperationAddr
' itself. Dragging a region sets RoiMove, and RoiChanged then runs once, on mouse-up or focus
' loss. CopyTo saves the dot table under a number that packs a worksheet and a mold. ArrayX and
' ArrayY sum the temporary offsets, one per DJ_Array entry.
Imports System.ComponentModel
Imports HalconDotNet
Imports Vision


Imports NationalInstruments.Vision.WindowsForms
Imports NationalInstruments.Vision
Imports Vision.Contour
Imports NationalInstruments.Vision.Acquisition
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports System.Collections.Concurrent
Imports Vision.ImageViewer


Imports Halcon
Imports PLCAP.Dispensing
Partial Public Class DJForm
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Base address of the command block that AddPoint fills: the type code goes here and the
  ''' parameters go at odd offsets 1, 3, 5 and up.
  ''' </summary>
  Public OperationAddr As UInt16   '操作地址

  Public jz As BaseStructure.XYPosition
  ''' <summary>
  ''' Set while a region geometry edit is pending, so that RoiChanged runs once per drag and not on
  ''' every geometry event.
  ''' </summary>
  Private RoiMove As Boolean
  Private ArrayTempX() As Double
  Private ArrayTempY() As Double
  Private ReadOnly DJ_Array As New List(Of Dispensing.DJ_Array)

  ''' <summary>
  ''' Picks the branch by the runtime type of Obj and adds up to three viewer markers at ((coord +
  ''' jz) * te). Parameters are written before the type code, so the code word is always the last
  ''' value stored; an unmatched type writes nothing.
  ''' </summary>
  Private Sub AddPoint(Obj As Object)
    Dim a As Dispensing.DJ_Move
    Dim b As Dispensing.DJ_Start
    Dim e As DJ_Line
    Dim g As DJ_GroupLine
    Dim h As DJ_Dot
    Dim i As DJ_Arc_Pass
    Dim k As DJ_Arc_Cen
    Dim m As DJ_Curve
    Dim n As DJ_Curve_End
    Dim o As DJ_Annular
    Dim r As DJ_Vision1
    Dim s As DJ_Vision2
    Dim x As DJ_AOI
    Dim y As DJ_Altimetry
    Dim as1 As DJ_AxisRun
    Dim br As New BaseStructure.XYPosition
    Dim bw As Double
    Dim by As Double
    ' Holds up to three markers; only the group line, both arc and annular branches use more than
    ' the first slot.
    Dim db(2) As Vision.PointContour
    Select Case True
      Case TypeOf Obj Is DJ_Move
        a = Obj
        db(0) = New Vision.PointContour With {.X = (a.X + jz.X) * te, .Y = (a.Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(0))
        ' Coordinates go in hundredths, so 12.34 is stored as 1234 and two decimal places survive
        ' in the integer word.
        PLC.DT(OperationAddr + 1).L = a.X * 100
        PLC.DT(OperationAddr + 3).L = a.Y * 100
        PLC.DT(OperationAddr + 5).L = a.Z * 100
        PLC.DT(OperationAddr).S = 4
      Case TypeOf Obj Is Dispensing.DJ_Start
        b = Obj
        db(0) = New Vision.PointContour With {.X = (b.X + jz.X) * te, .Y = (b.Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(0))
        PLC.DT(OperationAddr + 1).L = b.X * 100
        PLC.DT(OperationAddr + 3).L = b.Y * 100
        PLC.DT(OperationAddr + 5).L = b.Z * 100
        PLC.DT(OperationAddr).S = 2
      Case TypeOf Obj Is Dispensing.DJ_Line
        e = Obj
        db(0) = New Vision.PointContour With {.X = (e.X + jz.X) * te, .Y = (e.Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(0))
        PLC.DT(OperationAddr + 1).L = e.X * 100
        PLC.DT(OperationAddr + 3).L = e.Y * 100
        PLC.DT(OperationAddr + 5).L = e.Z * 100
        PLC.DT(OperationAddr).S = 4
      Case TypeOf Obj Is DJ_GroupLine                                                                                               '面
        g = Obj
        db(0) = New Vision.PointContour With {.X = (g.START_X + jz.X) * te, .Y = (g.START_Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(0))
        db(1) = New Vision.PointContour With {.X = (g.END_X + jz.X) * te, .Y = (g.END_Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(1))
        PLC.DT(OperationAddr + 1).L = g.START_X * 100
        PLC.DT(OperationAddr + 3).L = g.START_Y * 100
        PLC.DT(OperationAddr + 5).L = g.START_Z * 100
        PLC.DT(OperationAddr + 7).L = g.END_X * 100
        PLC.DT(OperationAddr + 9).L = g.END_Y * 100
        PLC.DT(OperationAddr + 11).L = g.END_Z * 100
        ' Group lines send start and end triples at offsets 1 to 11 under code 5, and both points
        ' are drawn.
        PLC.DT(OperationAddr).S = 5
      Case TypeOf Obj Is DJ_Dot       '点
        h = Obj
        db(0) = New Vision.PointContour With {.X = (h.X + jz.X) * te, .Y = (h.Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(0))
        PLC.DT(OperationAddr + 1).L = h.X * 100
        PLC.DT(OperationAddr + 3).L = h.Y * 100
        PLC.DT(OperationAddr + 5).L = h.Z * 100
        PLC.DT(OperationAddr).S = 6
      Case TypeOf Obj Is DJ_Arc_Pass        '弧    途经圆弧
        i = Obj
        db(0) = New Vision.PointContour With {.X = (i.Pass_X + jz.X) * te, .Y = (i.Pass_Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(0))
        db(1) = New Vision.PointContour With {.X = (i.End_X + jz.X) * te, .Y = (i.End_Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(1))
        PLC.DT(OperationAddr + 1).L = i.Pass_X * 100
        PLC.DT(OperationAddr + 3).L = i.Pass_Y * 100
        PLC.DT(OperationAddr + 5).L = i.Pass_Z * 100
        PLC.DT(OperationAddr + 7).L = i.End_X * 100
        PLC.DT(OperationAddr + 9).L = i.End_Y * 100
        PLC.DT(OperationAddr + 11).L = i.End_Z * 100
        ' The pass-through arc sends the pass point first and then the end point, under code 12.
        PLC.DT(OperationAddr).S = 12
      Case TypeOf Obj Is DJ_Arc_Cen          '弧  圆心圆弧
        k = Obj
        db(0) = New Vision.PointContour With {.X = (k.Cen_X + jz.X) * te, .Y = (k.Cen_Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(0))
        db(1) = New Vision.PointContour With {.X = (k.End_X + jz.X) * te, .Y = (k.End_Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(1))
        ' The centre arc sends the end point first and then the centre, the reverse of the
        ' pass-arc layout, under code 13.
        PLC.DT(OperationAddr + 1).L = k.End_X * 100
        PLC.DT(OperationAddr + 3).L = k.End_Y * 100
        PLC.DT(OperationAddr + 5).L = k.End_Z * 100
        PLC.DT(OperationAddr + 7).L = k.Cen_X * 100
        PLC.DT(OperationAddr + 9).L = k.Cen_Y * 100
        PLC.DT(OperationAddr + 11).L = k.End_Z * 100
        PLC.DT(OperationAddr).S = 13
      Case TypeOf Obj Is DJ_Curve         '线  曲线
        m = Obj
        db(0) = New Vision.PointContour With {.X = (m.X + jz.X) * te, .Y = (m.Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(0))
        PLC.DT(OperationAddr + 1).L = m.X * 100
        PLC.DT(OperationAddr + 3).L = m.Y * 100
        PLC.DT(OperationAddr + 5).L = m.Z * 100
        PLC.DT(OperationAddr).S = 4
      Case TypeOf Obj Is DJ_Curve_End        '线  曲线
        n = Obj
        db(0) = New Vision.PointContour With {.X = (n.X + jz.X) * te, .Y = (n.Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(0))
        PLC.DT(OperationAddr + 1).L = n.X * 100
        PLC.DT(OperationAddr + 3).L = n.Y * 100
        PLC.DT(OperationAddr + 5).L = n.Z * 100
        PLC.DT(OperationAddr).S = 4
      Case TypeOf Obj Is DJ_Annular
        o = Obj
        ' Converts the polar offset to XY. With Radius 10 and OffsetAngle 90, by = pi/2 and br is
        ' about (0, 10), so the PLC receives X about 0 and Y 1000 under code 6. A radius of zero
        ' or less puts the point at the origin.
        bw = o.Radius
        If bw > 0 Then
          by = o.OffsetAngle / (180 / Math.PI)
          br.X = bw * Math.Cos(by)
          br.Y = bw * Math.Sin(by)
        Else
          br.X = 0
          br.Y = 0
        End If
        db(0) = New Vision.PointContour With {.X = (br.X + jz.X) * te, .Y = (br.Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(0))
        PLC.DT(OperationAddr + 1).L = br.X * 100
        PLC.DT(OperationAddr + 3).L = br.Y * 100
        PLC.DT(OperationAddr + 5).L = 0
        PLC.DT(OperationAddr).S = 6
        ' The inner and outer radius markers use ImageAngle and are only drawn; they are never
        ' sent to the PLC.
        bw = o.InnerRadius
        If bw > 0 Then
          by = o.ImageAngle / (180 / Math.PI)
          br.X = bw * Math.Cos(by)
          br.Y = bw * Math.Sin(by)
        Else
          br.X = 0
          br.Y = 0
        End If
        db(1) = New Vision.PointContour With {.X = (br.X + jz.X) * te, .Y = (br.Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(1))
        bw = o.OuterRadius
        If bw > 0 Then
          by = o.ImageAngle / (180 / Math.PI)
          br.X = bw * Math.Cos(by)
          br.Y = bw * Math.Sin(by)
        Else
          br.X = 0
          br.Y = 0
        End If
        db(2) = New Vision.PointContour With {.X = (br.X + jz.X) * te, .Y = (br.Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(2))
      ' The vision, AOI and axis-run branches add no viewer marker and only fill the PLC block.
      Case TypeOf Obj Is DJ_Vision1
        r = Obj
        PLC.DT(OperationAddr + 1).L = r.X * 100
        PLC.DT(OperationAddr + 3).L = r.Y * 100
        PLC.DT(OperationAddr + 5).L = 0
        PLC.DT(OperationAddr).S = 19
      Case TypeOf Obj Is DJ_Vision2
        s = Obj
        PLC.DT(OperationAddr + 1).L = s.X * 100
        PLC.DT(OperationAddr + 3).L = s.Y * 100
        PLC.DT(OperationAddr + 5).L = 0
        PLC.DT(OperationAddr).S = 20
      Case TypeOf Obj Is DJ_AOI
        x = Obj
        PLC.DT(OperationAddr + 1).L = x.X * 100
        PLC.DT(OperationAddr + 3).L = x.Y * 100
        PLC.DT(OperationAddr + 5).L = 0
        PLC.DT(OperationAddr).S = 21
      Case TypeOf Obj Is DJ_Altimetry
        y = Obj
        db(0) = New Vision.PointContour With {.X = (y.X + jz.X) * te, .Y = (y.Y + jz.Y) * te}
        ImageViewer1.Roi.Add(db(0))
        PLC.DT(OperationAddr + 1).L = y.X * 100
        PLC.DT(OperationAddr + 3).L = y.Y * 100
        PLC.DT(OperationAddr + 5).L = 0
        PLC.DT(OperationAddr).S = 23
      Case TypeOf Obj Is Dispensing.DJ_AxisRun
        as1 = Obj
        PLC.DT(OperationAddr + 1).L = as1.Distance * 100
        PLC.DT(OperationAddr + 3).L = as1.Speed * 100
        PLC.DT(OperationAddr + 5).L = as1.Acc * 100
        ' Mode and Num are written as they stand, without the factor of 100 used for distances and
        ' speeds.
        PLC.DT(OperationAddr + 7).L = as1.Mode
        PLC.DT(OperationAddr + 9).L = as1.Num
        PLC.DT(OperationAddr).S = 17
    End Select
  End Sub
  Private Sub AxCWIMAQViewer1_ImageMouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ImageViewer1.ImageMouseDown
    ' Each right click toggles between Pan and Selection. Entering Pan turns ZoomToFit off so the
    ' view can be moved, and the 移动 and 选择 menu checks are then set to match the tool.
    If (e.Button = MouseButtons.Right) Then '右键，切换移动/选择
      Select Case ImageViewer1.ActiveTool
        Case Vision.ImageViewer.ViewerTools.Pan
          ImageViewer1.ActiveTool = Vision.ImageViewer.ViewerTools.Selection
        Case Else
          ImageViewer1.ActiveTool = Vision.ImageViewer.ViewerTools.Pan
          ImageViewer1.ZoomToFit = False
      End Select
      Select Case ImageViewer1.ActiveTool
        Case Vision.ImageViewer.ViewerTools.Selection
          移动.Checked = False
          选择.Checked = True
        Case Vision.ImageViewer.ViewerTools.Pan
          移动.Checked = True
          选择.Checked = False
      End Select
    End If
  End Sub
  Private Sub AxCWIMAQViewer1_ImageMouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles ImageViewer1.ImageMouseUp
    ' The middle button always returns to the Selection tool.
    If (e.Button = MouseButtons.Middle) Then '中键，选择
      ImageViewer1.ActiveTool = Vision.ImageViewer.ViewerTools.Selection
      选择.Checked = True
      移动.Checked = False
    End If
    ' Ends a pending drag: RoiChanged runs once and the flag is cleared.
    If RoiMove Then
      RoiChanged()
      RoiMove = False
    End If
  End Sub
  Private Sub ImageViewer1_LostFocus(sender As Object, e As EventArgs) Handles ImageViewer1.LostFocus
    ' Focus loss also ends a drag, so an edit is not lost when the pointer leaves before the
    ' button is released.
    If RoiMove Then
      RoiChanged()
      RoiMove = False
    End If
  End Sub

  Private Sub AxCWIMAQViewer1_RegionsChanged(sender As System.Object, e As Vision.Contour.ContoursChangedAction) Handles ImageViewer1.RoiChanged
    ' Geometry changes are ignored until LoadComp is set, so regions built during loading do not
    ' mark a pending edit.
    If LoadComp Then
      Select Case e
        Case Vision.Contour.ContoursChangedAction.ContourGeometryChanged
          RoiMove = True
      End Select
    End If
  End Sub
  ''' <summary>
  ''' Checks 原画 only when the zoom is exactly 1.0.
  ''' </summary>
  Private Sub ImageViewer1_ZoomChange(sender As Vision.ImageViewer, zoom As Double)
    原画.Checked = ImageViewer1.Zoom = 1.0
  End Sub
  Private Sub ImageViewer1_ZoomToFitChange(sender As Object, zoom As Double) Handles ImageViewer1.ZoomToFitChange
    自适应.Checked = ImageViewer1.ZoomToFit
  End Sub
  ''' <summary>
  ''' Reads the packed target from CopyStr at the selected index and asks for confirmation in the
  ''' current language before copying.
  ''' </summary>
  Private Sub 复制到_Click(sender As Object, e As EventArgs) Handles 复制到.Click
    Try
      Select Case SysLanguage
        Case LanguageEnum.英文
          If CopyStr.Count > 0 Then
            ' The entry packs two numbers: 305 means worksheet 3 (X \ 100) and mold 5 (X Mod 100).
            Dim X As UInteger = CopyStr(复制选项.SelectedIndex)
            If (MsgBox("Copy to worksheet" + (X \ 100).ToString() + "within the Mold" + (X Mod 100).ToString() + "Xi?", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes) Then
              CopyTo(X)
              MsgBox("Copied", MsgBoxStyle.OkOnly, "")
            End If
          Else
            MsgBox("The dispensing program does not exist", MsgBoxStyle.OkOnly, "")
          End If
        Case Else

          If CopyStr.Count > 0 Then
            Dim X As UInteger = CopyStr(复制选项.SelectedIndex)
            If (MsgBox("复制到工作单" + (X \ 100).ToString() + "内的模" + (X Mod 100).ToString() + "吗？", MsgBoxStyle.YesNo, "") = MsgBoxResult.Yes) Then
              CopyTo(X)
              MsgBox("已经复制", MsgBoxStyle.OkOnly, "")
            End If
          Else
            MsgBox("不存在点胶程序", MsgBoxStyle.OkOnly, "")
          End If

      End Select


    Catch ex As Exception
      ' Any failure, including an index that is out of range in CopyStr, is shown as a message and
      ' not raised.
      MsgBox(ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Calls WriteXml first, then saves the dot table to
  ''' AppDataPath\DotData\&lt;product&gt;\&lt;worksheet&gt;\&lt;mold&gt;.dd0. For Num 305 the file
  ''' is ...\3\5.dd0, and PLC.Dis(3).UpDate is set.
  ''' </summary>
  Private Sub CopyTo(Num As Integer)
    WriteXml()
    DJ_dbDataSet.DotTable.WriteXml(AppDataPath + "\DotData\" + PLC.DT(Product1.Addr).S.ToString + "\" + (Num \ 100).ToString + "\" + (Num Mod 100).ToString + ".dd0")
    PLC.Dis(Num \ 100).UpDate = True
  End Sub
#Region "更新map值"

  ''' <summary>
  ''' A middle click opens editing only for users at or above UserDJ, and only while the 修改 button
  ''' is enabled.
  ''' </summary>
  Private Sub DotTableDataGridView_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles DotTableDataGridView.MouseDown
    If e.Button = MouseButtons.Middle Then
      If PLC.User >= UserDJ And 修改.Enabled Then
        Edit()
      End If
    End If
  End Sub

#End Region

#Region "鼠标选中光标"

  ''' <summary>
  ''' Takes focus each time the pointer enters or moves over the grid.
  ''' </summary>
  Private Sub DotTableDataGridView_MouseEnter(sender As Object, e As EventArgs) Handles DotTableDataGridView.MouseEnter, DotTableDataGridView.MouseMove
    DotTableDataGridView.Focus()
  End Sub
#End Region
#Region "修改按钮"


  ''' <summary>
  ''' Sums the first DJ_Array.Count entries of ArrayTempX and returns 0 when the list is empty.
  ''' </summary>
  Private Function ArrayX() As Double
    Dim Val As Double = 0
    If DJ_Array.Count > 0 Then
      For X As Integer = 0 To DJ_Array.Count - 1
        Val += ArrayTempX(X)
      Next
    End If

    Return Val
  End Function
  ''' <summary>
  ''' The Y counterpart of ArrayX: it sums ArrayTempY over the same count and returns 0 for an empty
  ''' list.
  ''' </summary>
  Private Function ArrayY() As Double

    Dim Val As Double = 0
    If DJ_Array.Count > 0 Then
      For X As Integer = 0 To DJ_Array.Count - 1
        Val += ArrayTempY(X)
      Next
    End If
    Return Val
  End Function
#End Region

End Class
