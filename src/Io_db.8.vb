Partial Public Class Io_db
    Inherits Base_db(Of Io_row)


End Class
