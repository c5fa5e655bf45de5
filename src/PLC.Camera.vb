''' <summary>
''' The cameras of the machine: created and opened at the start, run with the scan, closed at the end.
''' </summary>
Partial Public Class PLC

    Public Shared Cam() As NiCamera = New NiCamera() {}

    ''' <summary>
    ''' Creates Cam(0 .. NiCamera.CameraCount - 1) as simulation cameras (frames from the images in
    ''' NiCamera.SimulationFolder) and opens them. Called at the start, on the UI thread, after Init.
    ''' </summary>
    Public Shared Sub InitCameras()
        ReDim Cam(NiCamera.CameraCount - 1)
        For i = 0 To Cam.Length - 1
            Cam(i) = New NiCamera(CUShort(i))
            Cam(i).Open(NiCamera.Type.Simulation, "CCD" & i)
        Next
    End Sub

    ''' <summary>Starts every camera's work; a camera refuses unless PLCRun is set, so call it after Run.</summary>
    Public Shared Sub RunCameras()
        For Each Camera As NiCamera In Cam
            Camera.Run()
        Next
    End Sub

    ''' <summary>Stops and closes every camera.</summary>
    Public Shared Sub CloseCameras()
        For Each Camera As NiCamera In Cam
            Camera.Stop()
            Camera.Colse()
        Next
    End Sub
End Class
