Namespace Dog
''' <summary>
''' Exposes the dongle vendor code as one public string constant, readable without an instance.
''' </summary>
Public Class VendorCode 
    '需要根据终端客户的加密狗原厂设置的识别码进行设置，详见加密狗文档-如何识别客户5.
    Public Const strVendorCode As String = "<DONGLE_VENDOR_CODE>"

End Class
End Namespace
