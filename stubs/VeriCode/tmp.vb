' temp
Namespace HVisionTemp
End Namespace
