' Responds to ROI edits on the second viewer by turning the first ROI's point into a template
' offset from the image centre. It reads the template settings string for this camera and Num from
' the product's NI.ini and parses it into one of three template kinds. It then sets the new X/Y
' offset, writes the string back to the same INI entry and mirrors the offset into N1 and N2.
' Updates run only while Lod is True.
Imports System.Threading
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.WindowsForms
Imports NationalInstruments.Vision
Imports TrajectoryAlgorithms
Imports System.Windows.Forms

Partial Public Class NIForm
    Inherits PLCForm

    Private Sub AxCWIMAQViewer2_RoiChanged(sender As Object, e As ContoursChangedEventArgs) Handles _
            AxCWIMAQViewer2.RoiChanged

        Dim CC As New NationalInstruments.Vision.PointContour '定义ROI数据
        Dim NI_Type As Object
        ' Captured so Finally can restore Lod after the branches clear it.
        Dim WasLod As Boolean = Lod
        Try
            ' Lod stays False while N1 and N2 are set below, so a re-entry during that update does
            ' nothing. When Lod was True on entry, Finally sets it True again on every exit,
            ' including errors and the early exit.
            If Lod Then
                保存.Enabled = True

                ' Exiting here still runs Finally, and 保存 stays enabled even though nothing is
                ' stored.
                If AxCWIMAQViewer2.Roi.Count = 0 Then Exit Sub
                ' If the first ROI's shape is not a point contour, the conversion throws and the
                ' Catch shows the error.
                CC = AxCWIMAQViewer2.Roi(0).Shape
                ' The section is Camera1.DB plus the camera number and the key is Num; a missing
                ' entry passes an empty string to the parser.
                NI_Type = NiCamera.NI_SetStr(
                        GetINI(Camera1.DB & NiCamera.CameraNum, Num, "",
                               PLC.AppDataPath & "" & PLC.DT(PLC.Product1.Addr).S & "\NI.ini"))
                ' The first matching kind wins; any other parsed result leaves the INI and N1/N2
                ' untouched.
                Select Case True
                    Case TypeOf NI_Type Is NiCamera.NI_Pattern
                        Lod = False
                        NI_Pattern = CType(NI_Type, NiCamera.NI_Pattern)
                        ' The offset is signed from the centre: width 640 and X 400 give 400 - 320
                        ' = 80; CInt rounds halves to even, so width 641 also uses 320.
                        NI_Pattern.X_Offset = CC.X - CInt(AxCWIMAQViewer2.Image.Width / 2)
                        NI_Pattern.Y_Offset = CC.Y - CInt(AxCWIMAQViewer2.Image.Height / 2)
                        ' Writes to the same section, key and file that were read, replacing the
                        ' whole settings string.
                        SetINI(Camera1.DB & CStr(NiCamera.CameraNum), CStr(Num), NiCamera.NI_GetStr(NI_Pattern),
                               PLC.AppDataPath & "" & PLC.DT(PLC.Product1.Addr).S & "\NI.ini")
                        N1.Value = NI_Pattern.X_Offset
                        N2.Value = NI_Pattern.Y_Offset
                        Lod = True
                        Timer2.Start()
                    Case TypeOf NI_Type Is NiCamera.NI_Geometric
                        Lod = False
                        NI_Geometric = CType(NI_Type, NiCamera.NI_Geometric)
                        NI_Geometric.X_Offset = CC.X - CInt(AxCWIMAQViewer2.Image.Width / 2)
                        NI_Geometric.Y_Offset = CC.Y - CInt(AxCWIMAQViewer2.Image.Height / 2)
                        SetINI(Camera1.DB & CStr(NiCamera.CameraNum), CStr(Num), NiCamera.NI_GetStr(NI_Geometric),
                               PLC.AppDataPath & "" & PLC.DT(PLC.Product1.Addr).S & "\NI.ini")
                        N1.Value = NI_Geometric.X_Offset
                        N2.Value = NI_Geometric.Y_Offset
                        Lod = True
                        Timer2.Start()
                    Case TypeOf NI_Type Is NiCamera.NI_Feature
                        Lod = False
                        NI_Feature = CType(NI_Type, NiCamera.NI_Feature)
                        NI_Feature.X_Offset = CC.X - CInt(AxCWIMAQViewer2.Image.Width / 2)
                        NI_Feature.Y_Offset = CC.Y - CInt(AxCWIMAQViewer2.Image.Height / 2)
                        SetINI(Camera1.DB & CStr(NiCamera.CameraNum), CStr(Num), NiCamera.NI_GetStr(NI_Feature),
                               PLC.AppDataPath & "" & PLC.DT(PLC.Product1.Addr).S & "\NI.ini")
                        N1.Value = NI_Feature.X_Offset
                        N2.Value = NI_Feature.Y_Offset
                        Lod = True
                        Timer2.Start()
                End Select
            End If
        Catch EX As Exception
            ' Errors from parsing, INI access or the cast are reported here, not rethrown.
            MsgBox(EX.ToString())
        Finally
            CC = Nothing

            NI_Type = Nothing
            If WasLod Then Lod = True

        End Try
    End Sub
End Class
