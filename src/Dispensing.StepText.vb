' Converts dispensing step objects to text and back. DJ_GetStr finds the step's concrete type and
' returns that type's own ToString output. DJ_SetStr takes the first field of a line and compares
' it with each step type's shared Par tag. It then builds a new instance of the matching type and
' lets that instance's ToObj parse the whole line. Both methods read the shared PLC.PLCRun flag
' and return Nothing while it is False, and each new step type needs a case in both methods.
Partial Public Class Dispensing
	''' <summary>
	''' Returns the text of one step object. An unrecognized object yields an empty string, which
	''' callers can tell apart from the Nothing returned while the PLC flag is off. A Nothing
	''' argument also yields an empty string, because TypeOf is False for Nothing in every case.
	''' </summary>
	Public Shared Function DJ_GetStr(Obj As Object) As String
		' This check runs before any type test, so no step is formatted while PLC.PLCRun is False.
		If PLC.PLCRun = False Then Return Nothing

		' Select Case True runs only the first Case whose TypeOf test holds. TypeOf also matches
		' derived types, so a class that inherits from a type listed earlier would be formatted by
		' that earlier case.
		Select Case True
			Case TypeOf Obj Is DJ_Init
				With DirectCast(Obj, DJ_Init) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Move
				With DirectCast(Obj, DJ_Move) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Start
				With DirectCast(Obj, DJ_Start) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_End
				With DirectCast(Obj, DJ_End) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Line
				With DirectCast(Obj, DJ_Line) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_GroupLine
				With DirectCast(Obj, DJ_GroupLine) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Dot
				With DirectCast(Obj, DJ_Dot) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Delay
				With DirectCast(Obj, DJ_Delay) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Actuate
				With DirectCast(Obj, DJ_Actuate) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Out
				With DirectCast(Obj, DJ_Out) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_In
				With DirectCast(Obj, DJ_In) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_AxisWait
				With DirectCast(Obj, DJ_AxisWait) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Arc_Pass
				With DirectCast(Obj, DJ_Arc_Pass) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Arc_Cen
				With DirectCast(Obj, DJ_Arc_Cen) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Curve
				With DirectCast(Obj, DJ_Curve) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Curve_End
				With DirectCast(Obj, DJ_Curve_End) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Annular
				With DirectCast(Obj, DJ_Annular) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_AxisRun
				With DirectCast(Obj, DJ_AxisRun) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_AxisStop
				With DirectCast(Obj, DJ_AxisStop) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Vision1
				With DirectCast(Obj, DJ_Vision1) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Vision2
				With DirectCast(Obj, DJ_Vision2) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_AOI
				With DirectCast(Obj, DJ_AOI) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Rotate
				With DirectCast(Obj, DJ_Rotate) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Altimetry
				With DirectCast(Obj, DJ_Altimetry) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Array
				With DirectCast(Obj, DJ_Array) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_ArrayEnd
				With DirectCast(Obj, DJ_ArrayEnd) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_Action
				With DirectCast(Obj, DJ_Action) : Return .ToString() : End With
			Case TypeOf Obj Is DJ_OriginPosOffset
				With DirectCast(Obj, DJ_OriginPosOffset) : Return .ToString() : End With
			Case Else : Return ""
		End Select
	End Function
	''' <summary>
	''' Builds a step object from one line of text. It returns Nothing in three cases: the PLC flag
	''' is off, the first field matches no tag, or the matched type's ToObj returns False. Any
	''' object it returns has passed its own type's parser.
	''' </summary>
	Public Shared Function DJ_SetStr(Str As String) As Object
		If PLC.PLCRun = False Then Return Nothing
		' The split result is used only to pick the type by its first field. The full string, tag
		' included, is what gets passed to ToObj.
		Dim ArrStr = Split(Str, AxisCMDSplit)
		If ArrStr.Length = 0 Then Return Nothing
		' Cases are tested from top to bottom, so if two types shared a Par value, only the first
		' one listed would ever be built.
		Select Case ArrStr(0)
			' A new instance is created on each call. If ToObj returns False, that instance is
			' dropped and Nothing is returned, so no half-filled object escapes.
			Case Is = DJ_Init.Par : Dim Item As New DJ_Init : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Move.Par : Dim Item As New DJ_Move : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Start.Par : Dim Item As New DJ_Start : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_End.Par : Dim Item As New DJ_End : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Line.Par : Dim Item As New DJ_Line : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_GroupLine.Par : Dim Item As New DJ_GroupLine : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Dot.Par : Dim Item As New DJ_Dot : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Delay.Par : Dim Item As New DJ_Delay : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Actuate.Par : Dim Item As New DJ_Actuate : If Item.ToObj(Str) Then Return Item Else Return Nothing
			' DJ_Out and DJ_In each accept two tags. For example, a line whose first field equals
			' DJ_Out.Par2 still produces a DJ_Out parsed by the same ToObj.
			Case Is = DJ_Out.Par, Is = DJ_Out.Par2 : Dim Item As New DJ_Out : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_In.Par, Is = DJ_In.Par2 : Dim Item As New DJ_In : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_AxisWait.Par : Dim Item As New DJ_AxisWait : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Arc_Pass.Par : Dim Item As New DJ_Arc_Pass : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Arc_Cen.Par : Dim Item As New DJ_Arc_Cen : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Curve.Par : Dim Item As New DJ_Curve : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Curve_End.Par : Dim Item As New DJ_Curve_End : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Annular.Par : Dim Item As New DJ_Annular : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_AxisRun.Par : Dim Item As New DJ_AxisRun : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_AxisStop.Par : Dim Item As New DJ_AxisStop : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Vision1.Par : Dim Item As New DJ_Vision1 : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Vision2.Par : Dim Item As New DJ_Vision2 : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_AOI.Par : Dim Item As New DJ_AOI : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Rotate.Par : Dim Item As New DJ_Rotate : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Altimetry.Par : Dim Item As New DJ_Altimetry : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Array.Par : Dim Item As New DJ_Array : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_ArrayEnd.Par : Dim Item As New DJ_ArrayEnd : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_Action.Par : Dim Item As New DJ_Action : If Item.ToObj(Str) Then Return Item Else Return Nothing
			Case Is = DJ_OriginPosOffset.Par : Dim Item As New DJ_OriginPosOffset : If Item.ToObj(Str) Then Return Item Else Return Nothing
			' An unknown tag returns Nothing, the same result as a failed parse, so callers cannot
			' tell the two apart from the return value.
			Case Else : Return Nothing
		End Select
	End Function

End Class
