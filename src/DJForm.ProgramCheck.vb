' Checks a dispensing program row by row before it is used. The parameter text in each DotTable
' row is parsed by DJ_SetStr into a typed point object. The resulting sequence is then walked
' once, in row order, against placement rules. Two pieces of state carry the rules across rows: a
' flag that marks being inside a Start…End segment, and a counter of open Curve sections. The
' position where the latest path element ends is also kept, so that Arc Pass points can be tested
' with GetCenter. The Init row at index 0 first runs a pre-pass that pairs each ARRAY point with
' its ArrayEnd by number and checks how ARRAY ranges overlap. The first broken rule raises an
' exception, whose message is returned through Str and can also be shown in a message box.
Imports Communicate
Imports dsCSharp
Imports SComm
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Common
Imports TeachingCalc
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports PLCAP.Dispensing
Imports System.Runtime.InteropServices.ComTypes
Imports BaseStructure
Imports Kintai
Imports Kintai.Repository.Dto
Imports Kintai.Repository
Imports Kintai.Repository.Dao
Imports Kintai.Repository.Enum
Imports TrajectoryAlgorithms

Partial Public Class DJForm
	Inherits System.Windows.Forms.Form

	'*********************************检查D文件***************************
	Private Function Conti_Checked(ALM As Boolean, ByRef Str As String) As Boolean
		' The function returns True only when every row passes. On the first failure it returns
		' False with the message in Str, and Str is left unchanged on success. StartP is the
		' position where the latest path element ends. NextP and CenterP are only the second and
		' third points handed to GetCenter.
		Dim StartP, NextP, CenterP As XYPosition
		Dim index As Int32
		' Receives GetCenter's output. Only GetCenter's Boolean result is used by this check.
		Dim Arc_Pass As ArcPass
		Dim Line As Dispensing.DJ_Line
		Dim Arc As Dispensing.DJ_Arc_Pass
		Dim Arc_Cen As Dispensing.DJ_Arc_Cen
		Dim Temp(0) As Object
		' True between a Start and the next End. It decides which point types are allowed on the
		' current row.
		Dim First As Boolean
		' Holds the result of each range test in the ARRAY pre-pass.
		Dim DoubleLoop As Boolean
		Dim Start As Dispensing.DJ_Start
		Dim Group As DJ_GroupLine
		' A collects ARRAY points in row order and B collects ArrayEnd points. Both are filled
		' only during the Init-row pre-pass and are cleared after it.
		Dim A As List(Of Dispensing.DJ_Array)
		Dim B As List(Of Dispensing.DJ_ArrayEnd)
		' Despite its name, this counts Curve points opened since the last Curve_End. Any nonzero
		' value means the current row lies inside a Curve section.
		Dim ArrayNum As Int32
		A = New List(Of Dispensing.DJ_Array)
		B = New List(Of Dispensing.DJ_ArrayEnd)
		Try
			' The two language branches apply the same rules. Only the empty-table message, the
			' message at the Curve row's last-row test and the final unclosed-Curve message
			' differ.
			Select Case SysLanguage
				Case LanguageEnum.英文
					' An empty table has no Init row to start from, so it is rejected before any
					' parsing.
					If DJ_dbDataSet.DotTable.Rows.Count = 0 Then Throw New ArgumentException("There are no points in the shape")
				Case Else
					If DJ_dbDataSet.DotTable.Rows.Count = 0 Then Throw New ArgumentException("图形内没有任何点")
			End Select

			' Temp gets exactly one slot per row, so an index into Temp is the same zero-based row
			' number quoted in every error message.
			ReDim Temp(DJ_dbDataSet.DotTable.Rows.Count - 1)
			' Index here is the local variable index, because Visual Basic names are not
			' case-sensitive.
			For Index = 0 To DJ_dbDataSet.DotTable.Rows.Count - 1 Step 1
				' CStr throws if the cell holds DBNull. That exception, like any exception from
				' DJ_SetStr, is caught below and reported as a failed check.
				Temp(Index) = DJ_SetStr(CStr(DJ_dbDataSet.DotTable.Rows(Index).Item("参数")))
			Next
			Select Case SysLanguage
				Case LanguageEnum.英文
					' A single pass in row order. The first broken rule throws and ends the whole
					' check.
					For i = 0 To Temp.Count - 1 Step 1
						' Row 0 must be the Init point. This guarantees that the ARRAY pre-pass
						' inside the Init case runs before any other row is examined.
						If i = 0 And Not TypeOf (Temp(i)) Is DJ_Init Then
							Throw New ArgumentException("第" + CStr(i) + "行不是起始点")
						End If
						' Select Case True takes the first Case whose TypeOf test holds. If any of
						' these point types derive from another, the order of the Cases decides
						' which rules apply.
						Select Case True
							Case TypeOf (Temp(i)) Is DJ_Init
								' Any Init after row 0 is rejected, so the pre-pass below runs
								' exactly once.
								If i > 0 Then Throw New ArgumentException("第" + CStr(i) + "行是多余的起始点")
								'==============检查ARRAYEnd=====================================================
								For C As Integer = 1 To Temp.Count - 1
									If 1 = CInt(If(TypeOf (Temp(C)) Is DJ_ArrayEnd, 1, 0)) Then '接受CType结果值
										Dim ARRAYEnd As DJ_ArrayEnd = CType(Temp(C), DJ_ArrayEnd)
										For j = 0 To B.Count - 1
											If B(j).Num = ARRAYEnd.Num Then
												Throw New ArgumentException("第" + CStr(C) + "行是多余的ArrayEnd点!")
											End If
										Next
										' Records the ArrayEnd's row, so that the ARRAY point with
										' the same Num can take it as the row where its group
										' ends.
										ARRAYEnd.PosNum = CUShort(C)
										B.Add(ARRAYEnd)
									End If
								Next
								'=========================================================================================================
								For C As Integer = 1 To Temp.Count - 1
									If 1 = CInt(If(TypeOf (Temp(C)) Is DJ_Array, 1, 0)) Then '接受CType结果值
										Dim array As DJ_Array = CType(Temp(C), DJ_Array)
										'============================开始检查ARRAY组是否有错误，如果有，跳出，若无到下一步=================
										For j = 0 To A.Count - 1
											If A(j).Num = array.Num Then Throw New ArgumentException("第" + CStr(C) + "行是多余的ARRAY点!")
										Next
										' B already holds every ArrayEnd, so an ARRAY point is
										' rejected once the accepted ARRAY points equal the number
										' of ArrayEnds. For example, with 2 ArrayEnds the third
										' ARRAY point fails here.
										If A.Count >= B.Count Then Throw New ArgumentException("第" + CStr(C) + "行是多余的ARRAY点!")
										'循环检查ARRAY组的首点和末点尾数对不对
										If B.Count > 0 Then
											' Linear search by Num. On a match, EndPosNum takes
											' that ArrayEnd's row. Reaching the last entry without
											' a match throws.
											For j = 0 To B.Count - 1
												If B(j).Num = array.Num Then
													array.EndPosNum = B(j).PosNum
													Exit For
												Else
													If j = B.Count - 1 Then
														Throw New ArgumentException("第" + CStr(C) + "行没有找到ARRAY匹配点，检查下标是否正确")
													End If
												End If
											Next
										Else
											' With no ArrayEnd in the program, every ARRAY point
											' is unmatched.
											Throw New ArgumentException("第" + CStr(C) + "行没有找到ARRAY匹配点，检查下标是否正确")
										End If
										'=================上述步骤确定了标准的ARRAY组，接下来进行区域相交判断=================================================================================
										'先判断每个声明组中有没有交集，再判断本声明组与其它声明组是否有交集******************
										array.PosNum = CUShort(C)
										array.X_Count -= 1 : array.Y_Count -= 1
										' ArrayClass is the group's index in A. Other groups store
										' this same index in their ListClass.
										array.ArrayClass = CUShort(A.Count)
										' Starts empty and later receives the A index of each
										' group found to enclose this one.
										array.ListClass = New List(Of UShort)
										A.Add(array)
									End If
								Next
								'==================================================================================================================================================
								If A.Count <> B.Count Then Throw New ArgumentException("ARRAY组报错！") '错误
								If A.Count > 1 Then '如果只有一个声明，就没必要判断有没有相交了
									' Each group C is compared with every other group D: first
									' those earlier in A, then those later. So every pair is
									' tested from both sides.
									For C As Integer = 0 To A.Count - 1
										If C > 0 Then
											For D = 0 To C - 1
												' Throws when C starts before D and C's end row is
												' neither strictly before both of D's rows nor
												' strictly after both, so it lands within D's range.
												' For example, C = rows 3..10 with D = rows 5..12 is
												' rejected. C = 3..20, which holds all of D, passes,
												' and so does C = 3..4, which lies entirely before
												' D.
												DoubleLoop = ((A(C).PosNum < A(D).PosNum) And Not ((A(C).EndPosNum < A(D).PosNum And A(C).EndPosNum < A(D).EndPosNum) Or (A(C).EndPosNum > A(D).PosNum And A(C).EndPosNum > A(D).EndPosNum)))
												' The message quotes both rows of group C, not D.
												If DoubleLoop Then Throw New ArgumentException("第" + CStr(A(C).PosNum) + "ARRAY组与第" + CStr(A(C).EndPosNum) + "ARRAY组有相交区域")
												' Throws when C starts after D and C's end is
												' neither past D's end nor strictly between D's
												' rows. With D = 2..12, both C = 5..20 and C = 5..8
												' pass. An end row equal to D's end, or not above
												' D's start, is rejected.
												DoubleLoop = ((A(C).PosNum > A(D).PosNum) And Not ((A(C).EndPosNum > A(D).PosNum And A(C).EndPosNum > A(D).EndPosNum) Or (A(C).EndPosNum > A(D).PosNum And A(C).EndPosNum < A(D).EndPosNum)))
												If DoubleLoop Then Throw New ArgumentException("第" + CStr(A(C).PosNum) + "ARRAY组与第" + CStr(A(C).EndPosNum) + "ARRAY组有相交区域")
												' When C lies strictly inside D, D's index is added
												' to C's ListClass as an enclosing group. For
												' example, D = 2..20 and C = 5..10 adds D to C's
												' list.
												DoubleLoop = ((A(C).PosNum > A(D).PosNum) And (A(C).EndPosNum > A(D).PosNum) And (A(C).EndPosNum < A(D).EndPosNum))
												If DoubleLoop Then A(C).ListClass.Add(CUShort(D))
											Next
										End If
										' The same three tests against the groups that follow C in
										' A.
										If C < A.Count - 1 Then
											For D = C + 1 To A.Count - 1
												DoubleLoop = ((A(C).PosNum < A(D).PosNum) And Not ((A(C).EndPosNum < A(D).PosNum And A(C).EndPosNum < A(D).EndPosNum) Or (A(C).EndPosNum > A(D).PosNum And A(C).EndPosNum > A(D).EndPosNum)))
												If DoubleLoop Then Throw New ArgumentException("第" + CStr(A(C).PosNum) + "ARRAY组与第" + CStr(A(C).EndPosNum) + "ARRAY组有相交区域")
												DoubleLoop = ((A(C).PosNum > A(D).PosNum) And Not ((A(C).EndPosNum > A(D).PosNum And A(C).EndPosNum > A(D).EndPosNum) Or (A(C).EndPosNum > A(D).PosNum And A(C).EndPosNum < A(D).EndPosNum)))
												If DoubleLoop Then Throw New ArgumentException("第" + CStr(A(C).PosNum) + "ARRAY组与第" + CStr(A(C).EndPosNum) + "ARRAY组有相交区域")
												DoubleLoop = ((A(C).PosNum > A(D).PosNum) And (A(C).EndPosNum > A(D).PosNum) And (A(C).EndPosNum < A(D).EndPosNum))
												If DoubleLoop Then A(C).ListClass.Add(CUShort(D))
											Next
										End If
									Next
								End If
								' The lists and the Curve counter are only needed for the
								' pre-pass. Resetting them lets the main walk go on from a clean
								' state.
								A.Clear() : B.Clear() : ArrayNum = 0 '清除范例特殊点位资源
							' Move is allowed only outside a Start…End segment.
							Case TypeOf (Temp(i)) Is DJ_Move
								If First Then Throw New ArgumentException("第" + CStr(i) + "行是Move点")
							' Start opens a segment. A second Start before End, or a Start inside
							' a Curve section, is rejected. Its X and Y become the current
							' position for later arc checks.
							Case TypeOf (Temp(i)) Is DJ_Start
								If First Then Throw New ArgumentException("第" + CStr(i) + "行是多余的Start点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								First = True
								Start = CType(Temp(i), DJ_Start)
								StartP.X = Start.X
								StartP.Y = Start.Y
							' End clears First whether or not a Start opened it. Only an open
							' Curve section blocks it.
							Case TypeOf (Temp(i)) Is DJ_End
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								First = False
							Case TypeOf (Temp(i)) Is DJ_Line
								' Path elements (Line, GroupLine, Arc Pass, Arc Cen) need an open
								' segment.
								If First = False Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的Line点")
								' i + 2 > Temp.Count holds only when i is the last row. With 5
								' rows, i = 4 fails and i = 3 passes, so at least one row must
								' follow this point.
								If i + 2 > Temp.Count Then Throw New ArgumentException("第" + CStr(i) + "行后的坐标点数小于2个")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								' The Line's end point becomes the current position for a
								' following Arc Pass.
								Line = CType(Temp(i), DJ_Line) : StartP.X = Line.X : StartP.Y = Line.Y
							Case TypeOf (Temp(i)) Is DJ_GroupLine
								If Not First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的GroupLine点")
								If i + 2 > Temp.Count Then Throw New ArgumentException("第" + CStr(i) + "行后的坐标点数小于2个")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								' The current position becomes the group's end point shifted by
								' Extend_F in X and Extend_R in Y. For example, END_X 10 with
								' Extend_F 2 gives X 12.
								Group = CType(Temp(i), DJ_GroupLine) : StartP.X = Group.END_X + Group.Extend_F : StartP.Y = Group.END_Y + Group.Extend_R
							Case TypeOf (Temp(i)) Is DJ_Dot
								' Dot and Move need no Curve test. A Curve can only open inside a
								' segment, and End is refused while a Curve is open, so ArrayNum
								' is always 0 outside a segment.
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的Dot点")
							' Delay, Actuate, Out, In, AxisWait and OriginPosOffset may appear
							' inside or outside a segment, but never inside a Curve section.
							Case TypeOf (Temp(i)) Is DJ_Delay
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_Actuate
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_Out
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_In
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_AxisWait
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_Arc_Pass
								If First = False Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的Arc Pass点")
								If i + 2 > Temp.Count Then Throw New ArgumentException("第" + CStr(i) + "行后的坐标点数小于2个")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								Arc = CType(Temp(i), DJ_Arc_Pass)
								' CenterP here holds the arc's end point, not a center. It is
								' simply GetCenter's third point, after the current position and
								' the pass point.
								NextP.X = Arc.Pass_X : NextP.Y = Arc.Pass_Y : CenterP.X = Arc.End_X : CenterP.Y = Arc.End_Y
								' The row is rejected when GetCenter reports failure for these
								' three points. On success, the arc's end becomes the current
								' position.
								If GetCenter(StartP, NextP, CenterP, Arc_Pass) = False Then Throw New ArgumentException("第" + CStr(i) + "行圆上三点计算错误")
								StartP.X = Arc.End_X : StartP.Y = Arc.End_Y
							Case TypeOf (Temp(i)) Is DJ_Arc_Cen
								If First = False Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的Arc Cen点")
								If i + 2 > Temp.Count Then Throw New ArgumentException("第" + CStr(i) + "行后的坐标点数小于2个")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								' Arc Cen gets no geometric test here. Only its end point updates
								' the current position.
								Arc_Cen = CType(Temp(i), DJ_Arc_Cen) : StartP.X = Arc_Cen.End_X : StartP.Y = Arc_Cen.End_Y
							' Curve needs an open segment and at least one following row. Its
							' last-row message differs from the other branch. It does not test
							' ArrayNum, so a second Curve before Curve_End raises the count to 2.
							Case TypeOf (Temp(i)) Is DJ_Curve
								If Not First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的Curve点")
								If i + 2 > Temp.Count Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								ArrayNum += 1
							Case TypeOf (Temp(i)) Is DJ_Curve_End
								If First = False Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的Curve_End点")
								If i + 2 > Temp.Count Then Throw New ArgumentException("第" + CStr(i) + "行后的坐标点数小于2个")
								Dim D As DJ_Curve_End = CType(Temp(i), DJ_Curve_End)
								' A Curve_End with no open Curve is accepted only in 平滑过渡 mode. In
								' either case the counter drops to 0, which closes every open
								' Curve at once.
								If D.Mode <> CurveMoveMode.平滑过渡 And ArrayNum < 1 Then Throw New ArgumentException("第" + CStr(i) + "行是多余的Curve_End点")
								ArrayNum = 0
							Case TypeOf (Temp(i)) Is DJ_Annular
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的Dot点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_AxisRun
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								' AxisRun and AxisStop also require at least one extra axis in
								' Dis.AxisExt.
								If Dis.AxisExt.Count = 0 Then Throw New ArgumentException("第" + CStr(i) + "行当前机种未定义附加轴")
							Case TypeOf (Temp(i)) Is DJ_AxisStop
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								If Dis.AxisExt.Count = 0 Then Throw New ArgumentException("第" + CStr(i) + "行当前机种未定义附加轴")
							Case TypeOf (Temp(i)) Is DJ_Vision1
								' Vision1, Vision2, AOI, Rotate, Altimetry, Action and Annular are
								' allowed only outside a segment and outside any Curve.
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的定位1点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_Vision2
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的定位2点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_AOI
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的AOI点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_Rotate
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的旋转中心点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_Altimetry
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的测高点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								'*****************ARRAY组检测
							Case TypeOf (Temp(i)) Is DJ_Array
								' ARRAY points are allowed only outside a segment. Temp(i - 1) is
								' always in range here, because row 0 is Init.
								If First Then Throw New ArgumentException("第" + CStr(i) + "行是一个合法的第一次ARRAY定义点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								' The row before an ARRAY point must not be a Start or a path
								' element.
								If TypeOf (Temp(i - 1)) Is DJ_Start Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Start点，ARRAY定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_Line Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Line点，ARRAY定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_GroupLine Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为GroupLine点，ARRAY定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_Arc_Cen Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Arc点，ARRAY定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_Arc_Pass Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Arc点，ARRAY定义错误")
								' ARRAY must not be the last row. This test comes before Temp(i +
								' 1) is read, which keeps the index in range.
								If i = Temp.Length - 1 Then Throw New ArgumentException("第" + CStr(i) + "行为最后一个点，ARRAY定义错误")
								If TypeOf (Temp(i + 1)) Is DJ_Line Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为Line点，ARRAY定义错误")
								If TypeOf (Temp(i + 1)) Is DJ_GroupLine Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为GroupLine点，ARRAY定义错误")
								If TypeOf (Temp(i + 1)) Is DJ_Arc_Cen Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为Arc点，ARRAY定义错误")
								If TypeOf (Temp(i + 1)) Is DJ_Arc_Pass Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为Arc点，ARRAY定义错误")
								' An ArrayEnd directly after its ARRAY point is rejected, so at
								' least one other row must sit between them.
								If TypeOf (Temp(i + 1)) Is DJ_ArrayEnd Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为ArrayEnd点，ARRAY定义错误")
							Case TypeOf (Temp(i)) Is DJ_ArrayEnd
								If First Then Throw New ArgumentException("第" + CStr(i) + "行是一个合法的ArrayEnd点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								' The row before an ArrayEnd must not be a Start, a path element
								' or an ARRAY point.
								If TypeOf (Temp(i - 1)) Is DJ_Start Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Start点，ArrayEnd定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_Line Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Line点，ArrayEnd定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_GroupLine Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为GroupLine点，ArrayEnd定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_Arc_Cen Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Arc点，ArrayEnd定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_Arc_Pass Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Arc点，ArrayEnd定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_Array Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为ARRAY范例点，ArrayEnd定义错误")
								' An ArrayEnd may be the last row. The next-row rules apply only
								' when a next row exists.
								If i < Temp.Length - 1 Then
									If TypeOf (Temp(i + 1)) Is DJ_Line Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为Line点，ArrayEnd定义错误")
									If TypeOf (Temp(i + 1)) Is DJ_GroupLine Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为GroupLine点，ArrayEnd定义错误")
									If TypeOf (Temp(i + 1)) Is DJ_Arc_Cen Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为Arc点，ArrayEnd定义错误")
									If TypeOf (Temp(i + 1)) Is DJ_Arc_Pass Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为Arc点，ArrayEnd定义错误")
								End If
								'**************************
							Case TypeOf (Temp(i)) Is DJ_Action
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的动作点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_OriginPosOffset
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							' Any parsed type not listed above reaches here, as does Nothing,
							' because TypeOf Nothing is always False.
							Case Else
								Throw New ArgumentException("第" + CStr(i) + "行的数据品质有问题，请删除该行!")
						End Select
					Next
					' After the last row, an open segment means the program is not closed. The
					' message quotes the last row's index.
					If First Then Throw New ArgumentException("第" + CStr(DJ_dbDataSet.DotTable.Rows.Count - 1) + "行不闭合")
					' An open Curve section is also reported as not closed. The other branch gives
					' a separate Curve message here.
					If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(DJ_dbDataSet.DotTable.Rows.Count - 1) + "行不闭合")
				Case Else
					' Same rules as the English branch, walked in the same row order.
					For i = 0 To Temp.Count - 1 Step 1
						If i = 0 And Not TypeOf (Temp(i)) Is DJ_Init Then
							Throw New ArgumentException("第" + CStr(i) + "行不是起始点")
						End If
						Select Case True
							Case TypeOf (Temp(i)) Is DJ_Init
								' As above, a second Init is rejected, so the ARRAY pre-pass runs
								' once.
								If i > 0 Then Throw New ArgumentException("第" + CStr(i) + "行是多余的起始点")
								'==============检查ARRAYEnd=====================================================
								For C As Integer = 1 To Temp.Count - 1
									If 1 = CInt(If(TypeOf (Temp(C)) Is DJ_ArrayEnd, 1, 0)) Then '接受CType结果值
										Dim ARRAYEnd As DJ_ArrayEnd = CType(Temp(C), DJ_ArrayEnd)
										For j = 0 To B.Count - 1
											If B(j).Num = ARRAYEnd.Num Then
												Throw New ArgumentException("第" + CStr(C) + "行是多余的ArrayEnd点!")
											End If
										Next
										ARRAYEnd.PosNum = CUShort(C)
										B.Add(ARRAYEnd)
									End If
								Next
								'=========================================================================================================
								For C As Integer = 1 To Temp.Count - 1
									If 1 = CInt(If(TypeOf (Temp(C)) Is DJ_Array, 1, 0)) Then '接受CType结果值
										Dim array As DJ_Array = CType(Temp(C), DJ_Array)
										'============================开始检查ARRAY组是否有错误，如果有，跳出，若无到下一步=================
										For j = 0 To A.Count - 1
											If A(j).Num = array.Num Then Throw New ArgumentException("第" + CStr(C) + "行是多余的ARRAY点!")
										Next
										' The ARRAY count may not reach the ArrayEnd count before
										' this point is added, which caps ARRAY points at the
										' number of ArrayEnds.
										If A.Count >= B.Count Then Throw New ArgumentException("第" + CStr(C) + "行是多余的ARRAY点!")
										'循环检查ARRAY组的首点和末点尾数对不对
										If B.Count > 0 Then
											For j = 0 To B.Count - 1
												If B(j).Num = array.Num Then
													array.EndPosNum = B(j).PosNum
													Exit For
												Else
													If j = B.Count - 1 Then
														Throw New ArgumentException("第" + CStr(C) + "行没有找到ARRAY匹配点，检查下标是否正确")
													End If
												End If
											Next
										Else
											Throw New ArgumentException("第" + CStr(C) + "行没有找到ARRAY匹配点，检查下标是否正确")
										End If
										'=================上述步骤确定了标准的ARRAY组，接下来进行区域相交判断=================================================================================
										'先判断每个声明组中有没有交集，再判断本声明组与其它声明组是否有交集******************
										array.PosNum = CUShort(C)
										' Both grid counts are stored reduced by one, as in the
										' English branch.
										array.X_Count -= 1 : array.Y_Count -= 1
										array.ArrayClass = CUShort(A.Count)
										array.ListClass = New List(Of UShort)
										A.Add(array)
									End If
								Next
								'==================================================================================================================================================
								If A.Count <> B.Count Then Throw New ArgumentException("ARRAY组报错！") '错误
								If A.Count > 1 Then '如果只有一个声明，就没必要判断有没有相交了
									For C As Integer = 0 To A.Count - 1
										If C > 0 Then
											For D = 0 To C - 1
												' Partial overlap where C starts first and ends
												' inside D. For example, C = 3..10 against D =
												' 5..12.
												DoubleLoop = ((A(C).PosNum < A(D).PosNum) And Not ((A(C).EndPosNum < A(D).PosNum And A(C).EndPosNum < A(D).EndPosNum) Or (A(C).EndPosNum > A(D).PosNum And A(C).EndPosNum > A(D).EndPosNum)))
												If DoubleLoop Then Throw New ArgumentException("第" + CStr(A(C).PosNum) + "ARRAY组与第" + CStr(A(C).EndPosNum) + "ARRAY组有相交区域")
												DoubleLoop = ((A(C).PosNum > A(D).PosNum) And Not ((A(C).EndPosNum > A(D).PosNum And A(C).EndPosNum > A(D).EndPosNum) Or (A(C).EndPosNum > A(D).PosNum And A(C).EndPosNum < A(D).EndPosNum)))
												If DoubleLoop Then Throw New ArgumentException("第" + CStr(A(C).PosNum) + "ARRAY组与第" + CStr(A(C).EndPosNum) + "ARRAY组有相交区域")
												' Strict nesting of C inside D records D in C's
												' ListClass.
												DoubleLoop = ((A(C).PosNum > A(D).PosNum) And (A(C).EndPosNum > A(D).PosNum) And (A(C).EndPosNum < A(D).EndPosNum))
												If DoubleLoop Then A(C).ListClass.Add(CUShort(D))
											Next
										End If
										If C < A.Count - 1 Then
											For D = C + 1 To A.Count - 1
												DoubleLoop = ((A(C).PosNum < A(D).PosNum) And Not ((A(C).EndPosNum < A(D).PosNum And A(C).EndPosNum < A(D).EndPosNum) Or (A(C).EndPosNum > A(D).PosNum And A(C).EndPosNum > A(D).EndPosNum)))
												If DoubleLoop Then Throw New ArgumentException("第" + CStr(A(C).PosNum) + "ARRAY组与第" + CStr(A(C).EndPosNum) + "ARRAY组有相交区域")
												DoubleLoop = ((A(C).PosNum > A(D).PosNum) And Not ((A(C).EndPosNum > A(D).PosNum And A(C).EndPosNum > A(D).EndPosNum) Or (A(C).EndPosNum > A(D).PosNum And A(C).EndPosNum < A(D).EndPosNum)))
												If DoubleLoop Then Throw New ArgumentException("第" + CStr(A(C).PosNum) + "ARRAY组与第" + CStr(A(C).EndPosNum) + "ARRAY组有相交区域")
												DoubleLoop = ((A(C).PosNum > A(D).PosNum) And (A(C).EndPosNum > A(D).PosNum) And (A(C).EndPosNum < A(D).EndPosNum))
												If DoubleLoop Then A(C).ListClass.Add(CUShort(D))
											Next
										End If
									Next
								End If
								' Clears pre-pass state before the remaining rows are checked.
								A.Clear() : B.Clear() : ArrayNum = 0 '清除范例特殊点位资源
							Case TypeOf (Temp(i)) Is DJ_Move
								If First Then Throw New ArgumentException("第" + CStr(i) + "行是Move点")
							Case TypeOf (Temp(i)) Is DJ_Start
								If First Then Throw New ArgumentException("第" + CStr(i) + "行是多余的Start点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								First = True
								Start = CType(Temp(i), DJ_Start)
								StartP.X = Start.X
								StartP.Y = Start.Y
							Case TypeOf (Temp(i)) Is DJ_End
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								First = False
							Case TypeOf (Temp(i)) Is DJ_Line
								If First = False Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的Line点")
								' Fails only when this Line is the last row.
								If i + 2 > Temp.Count Then Throw New ArgumentException("第" + CStr(i) + "行后的坐标点数小于2个")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								Line = CType(Temp(i), DJ_Line) : StartP.X = Line.X : StartP.Y = Line.Y
							Case TypeOf (Temp(i)) Is DJ_GroupLine
								If Not First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的GroupLine点")
								If i + 2 > Temp.Count Then Throw New ArgumentException("第" + CStr(i) + "行后的坐标点数小于2个")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								' The GroupLine's extended end point becomes the current position.
								Group = CType(Temp(i), DJ_GroupLine) : StartP.X = Group.END_X + Group.Extend_F : StartP.Y = Group.END_Y + Group.Extend_R
							Case TypeOf (Temp(i)) Is DJ_Dot
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的Dot点")
							Case TypeOf (Temp(i)) Is DJ_Delay
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_Actuate
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_Out
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_In
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_AxisWait
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_Arc_Pass
								If First = False Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的Arc Pass点")
								If i + 2 > Temp.Count Then Throw New ArgumentException("第" + CStr(i) + "行后的坐标点数小于2个")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								Arc = CType(Temp(i), DJ_Arc_Pass)
								NextP.X = Arc.Pass_X : NextP.Y = Arc.Pass_Y : CenterP.X = Arc.End_X : CenterP.Y = Arc.End_Y
								' Same three-point test: the current position, then the pass
								' point, then the arc's end point.
								If GetCenter(StartP, NextP, CenterP, Arc_Pass) = False Then Throw New ArgumentException("第" + CStr(i) + "行圆上三点计算错误")
								StartP.X = Arc.End_X : StartP.Y = Arc.End_Y
							Case TypeOf (Temp(i)) Is DJ_Arc_Cen
								If First = False Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的Arc Cen点")
								If i + 2 > Temp.Count Then Throw New ArgumentException("第" + CStr(i) + "行后的坐标点数小于2个")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								Arc_Cen = CType(Temp(i), DJ_Arc_Cen) : StartP.X = Arc_Cen.End_X : StartP.Y = Arc_Cen.End_Y
							Case TypeOf (Temp(i)) Is DJ_Curve
								If Not First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的Curve点")
								' Unlike the English branch, this last-row failure uses the
								' coordinate-count message.
								If i + 2 > Temp.Count Then Throw New ArgumentException("第" + CStr(i) + "行后的坐标点数小于2个")
								ArrayNum += 1
							Case TypeOf (Temp(i)) Is DJ_Curve_End
								If First = False Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的Curve_End点")
								If i + 2 > Temp.Count Then Throw New ArgumentException("第" + CStr(i) + "行后的坐标点数小于2个")
								Dim D As DJ_Curve_End = CType(Temp(i), DJ_Curve_End)
								' The mode decides whether a Curve_End without a matching Curve is
								' tolerated.
								If D.Mode <> CurveMoveMode.平滑过渡 And ArrayNum < 1 Then Throw New ArgumentException("第" + CStr(i) + "行是多余的Curve_End点")
								ArrayNum = 0
							Case TypeOf (Temp(i)) Is DJ_Annular
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的Dot点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_AxisRun
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								' No extra axis defined means AxisRun cannot be used on this
								' machine.
								If Dis.AxisExt.Count = 0 Then Throw New ArgumentException("第" + CStr(i) + "行当前机种未定义附加轴")
							Case TypeOf (Temp(i)) Is DJ_AxisStop
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								If Dis.AxisExt.Count = 0 Then Throw New ArgumentException("第" + CStr(i) + "行当前机种未定义附加轴")
							Case TypeOf (Temp(i)) Is DJ_Vision1
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的定位1点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_Vision2
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的定位2点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_AOI
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的AOI点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_Rotate
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的旋转中心点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_Altimetry
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的测高点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								'*****************ARRAY组检测
							Case TypeOf (Temp(i)) Is DJ_Array
								If First Then Throw New ArgumentException("第" + CStr(i) + "行是一个合法的第一次ARRAY定义点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								If TypeOf (Temp(i - 1)) Is DJ_Start Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Start点，ARRAY定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_Line Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Line点，ARRAY定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_GroupLine Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为GroupLine点，ARRAY定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_Arc_Cen Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Arc点，ARRAY定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_Arc_Pass Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Arc点，ARRAY定义错误")
								' Keeps the following Temp(i + 1) reads inside the array.
								If i = Temp.Length - 1 Then Throw New ArgumentException("第" + CStr(i) + "行为最后一个点，ARRAY定义错误")
								If TypeOf (Temp(i + 1)) Is DJ_Line Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为Line点，ARRAY定义错误")
								If TypeOf (Temp(i + 1)) Is DJ_GroupLine Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为GroupLine点，ARRAY定义错误")
								If TypeOf (Temp(i + 1)) Is DJ_Arc_Cen Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为Arc点，ARRAY定义错误")
								If TypeOf (Temp(i + 1)) Is DJ_Arc_Pass Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为Arc点，ARRAY定义错误")
								If TypeOf (Temp(i + 1)) Is DJ_ArrayEnd Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为ArrayEnd点，ARRAY定义错误")
							Case TypeOf (Temp(i)) Is DJ_ArrayEnd
								If First Then Throw New ArgumentException("第" + CStr(i) + "行是一个合法的ArrayEnd点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
								If TypeOf (Temp(i - 1)) Is DJ_Start Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Start点，ArrayEnd定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_Line Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Line点，ArrayEnd定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_GroupLine Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为GroupLine点，ArrayEnd定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_Arc_Cen Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Arc点，ArrayEnd定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_Arc_Pass Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为Arc点，ArrayEnd定义错误")
								If TypeOf (Temp(i - 1)) Is DJ_Array Then Throw New ArgumentException("第" + CStr(i) + "行上一个点为ARRAY范例点，ArrayEnd定义错误")
								' The next-row checks are skipped when the ArrayEnd is the final
								' row.
								If i < Temp.Length - 1 Then
									If TypeOf (Temp(i + 1)) Is DJ_Line Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为Line点，ArrayEnd定义错误")
									If TypeOf (Temp(i + 1)) Is DJ_GroupLine Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为GroupLine点，ArrayEnd定义错误")
									If TypeOf (Temp(i + 1)) Is DJ_Arc_Cen Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为Arc点，ArrayEnd定义错误")
									If TypeOf (Temp(i + 1)) Is DJ_Arc_Pass Then Throw New ArgumentException("第" + CStr(i) + "行下一个点为Arc点，ArrayEnd定义错误")
								End If
								'**************************
							Case TypeOf (Temp(i)) Is DJ_Action
								If First Then Throw New ArgumentException("第" + CStr(i) + "行不是一个合法的动作点")
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							Case TypeOf (Temp(i)) Is DJ_OriginPosOffset
								If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(i) + "行位于Curve段内，不允许该点")
							' Unknown or unparsed rows fail the check.
							Case Else
								Throw New ArgumentException("第" + CStr(i) + "行的数据品质有问题，请删除该行!")
						End Select
					Next
					If First Then Throw New ArgumentException("第" + CStr(DJ_dbDataSet.DotTable.Rows.Count - 1) + "行不闭合")
					' An unfinished Curve section gets its own message here.
					If ArrayNum > 0 Then Throw New ArgumentException("第" + CStr(DJ_dbDataSet.DotTable.Rows.Count - 1) + "行的Curve段没有结束")
			End Select

			' Reached only when every row passed every rule.
			Return True
		Catch ex As Exception
			' Any exception, including a parse or cast failure, turns into a False result. Str is
			' set only on this path.
			Str = ex.Message
			' ALM decides whether the user sees a modal error box. Callers that pass False rely on
			' Str alone.
			If ALM Then MessageBox.Show(ex.Message, "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return False
		End Try
	End Function
End Class
