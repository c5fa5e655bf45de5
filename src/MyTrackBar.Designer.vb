Partial Class MyTrackBar
    Inherits System.Windows.Forms.TrackBar

End Class
