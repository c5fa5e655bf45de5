Partial Public Class Dispensing
    ''' <summary>
    ''' The run thread started by Run: turns every row of DotTable into its step (DJ_SetStr) and
    ''' runs the steps from H = 0; each step's Run sets H to the next step (DJ_ArrayEnd jumps back).
    ''' Clearing Busy stops the table. With OnlyVision only DJ_Init and the vision steps run.
    ''' A failing step stops the table with ALM_Code set (指令执行错误 unless the step set another).
    ''' </summary>
    Private Sub ContinueMove()
        Try
            ' Every row is parsed into Continue_Obj while ReadLock is held, and this finishes
            ' before any step runs. A bad row therefore stops the run before any motion starts.
            SyncLock ReadLock
                Continue_Obj.Clear()
                For Each R As DataRow In DJ_dbDataSet.DotTable.Rows
                    Dim O As Object = DJ_SetStr(CStr(R("参数")))
                    ' If DJ_SetStr returns Nothing for a row, the row's text is thrown as an
                    ' ArgumentException. The Catch below then sets the alarm and calls Stop_Run.
                    If O Is Nothing Then Throw New ArgumentException(CStr(R("参数")))
                    Continue_Obj.Add(O)
                Next
            End SyncLock
            H = 0
            ' MyBusy is checked only between steps, so clearing it takes effect after the current
            ' step returns. An H at or past Count ends the loop normally.
            While MyBusy AndAlso H < Continue_Obj.Count
                ' H is copied to i before the step runs, so the step gets its own index even if it
                ' changes H. Example: a DJ_ArrayEnd at index 9 can set H back to 4.
                Dim i As Integer = H
                Dim O As Object = Continue_Obj(i)
                ' A skipped step must advance H itself, or the loop would keep picking the same
                ' step.
                If OnlyVision AndAlso Not (TypeOf O Is DJ_Init OrElse TypeOf O Is DJ_Vision1 OrElse TypeOf O Is DJ_Vision2) Then
                    H = i + 1
                    Continue While
                End If
                Select Case True
                    Case TypeOf O Is DJ_Init : DJINIT = DirectCast(O, DJ_Init) : DJINIT.Run(i, Me)
                    Case TypeOf O Is DJ_Move : DirectCast(O, DJ_Move).Run(i, Me)
                    Case TypeOf O Is DJ_Start : DirectCast(O, DJ_Start).Run(i, Me)
                    Case TypeOf O Is DJ_End : DirectCast(O, DJ_End).Run(i, Me)
                    Case TypeOf O Is DJ_Line : DirectCast(O, DJ_Line).Run(i, Me)
                    Case TypeOf O Is DJ_GroupLine : DirectCast(O, DJ_GroupLine).Run(i, Me)
                    Case TypeOf O Is DJ_Dot : DirectCast(O, DJ_Dot).Run(i, Me)
                    Case TypeOf O Is DJ_Delay : DirectCast(O, DJ_Delay).Run(i, Me, False)
                    Case TypeOf O Is DJ_Actuate : DirectCast(O, DJ_Actuate).Run(i, Me)
                    Case TypeOf O Is DJ_Out : DirectCast(O, DJ_Out).Run(i, Me)
                    Case TypeOf O Is DJ_In : DirectCast(O, DJ_In).Run(i, Me, False)
                    Case TypeOf O Is DJ_AxisWait : DirectCast(O, DJ_AxisWait).Run(i, Me, False)
                    Case TypeOf O Is DJ_Arc_Pass : DirectCast(O, DJ_Arc_Pass).Run(i, Me)
                    Case TypeOf O Is DJ_Arc_Cen : DirectCast(O, DJ_Arc_Cen).Run(i, Me)
                    Case TypeOf O Is DJ_Curve : DirectCast(O, DJ_Curve).Run(i, Me)
                    Case TypeOf O Is DJ_Curve_End : DirectCast(O, DJ_Curve_End).Run(i, Me)
                    Case TypeOf O Is DJ_Annular : DirectCast(O, DJ_Annular).Run(i, Me)
                    Case TypeOf O Is DJ_AxisRun : DirectCast(O, DJ_AxisRun).Run(i, Me)
                    Case TypeOf O Is DJ_AxisStop : DirectCast(O, DJ_AxisStop).Run(i, Me)
                    Case TypeOf O Is DJ_Vision1 : DirectCast(O, DJ_Vision1).Run(i, Me)
                    Case TypeOf O Is DJ_Vision2 : DirectCast(O, DJ_Vision2).Run(i, Me)
                    Case TypeOf O Is DJ_AOI : DirectCast(O, DJ_AOI).Run(i, Me)
                    Case TypeOf O Is DJ_Rotate : DirectCast(O, DJ_Rotate).Run(i, Me)
                    Case TypeOf O Is DJ_Altimetry : DirectCast(O, DJ_Altimetry).Run(i, Me)
                    Case TypeOf O Is DJ_Array : DirectCast(O, DJ_Array).Run(i, Me)
                    Case TypeOf O Is DJ_ArrayEnd : DirectCast(O, DJ_ArrayEnd).Run(i, Me)
                    Case TypeOf O Is DJ_Action : DirectCast(O, DJ_Action).Run(i, Me)
                    Case TypeOf O Is DJ_OriginPosOffset : DirectCast(O, DJ_OriginPosOffset).Run(i, Me)
                    ' An unmatched type is passed over by advancing H, so the loop cannot stall on
                    ' it.
                    Case Else : H = i + 1
                End Select
            End While
            ' MyBusy still being set here means the loop ran off the end of the table. XT_Run then
            ' starts any motion still queued, and WaitFinish waits for it to finish.
            If MyBusy Then
                XT_Run()
                WaitFinish()
            Else
                Stop_Run()
            End If
        Catch ex As Exception
            ' Only the normal code is replaced, so an alarm that a failing step set itself is
            ' kept.
            If ALM_Code = DJ_ALM.正常 Then ALM_Code = DJ_ALM.指令执行错误
            ' A failure inside Stop_Run is swallowed, so it cannot escape the run thread.
            Try
                Stop_Run()
            Catch
            End Try
        Finally
            ' MyBusy is cleared on every exit path, whether the run finished, was stopped or
            ' failed.
            MyBusy = False
        End Try
    End Sub
End Class
