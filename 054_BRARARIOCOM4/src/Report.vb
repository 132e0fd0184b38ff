''' <summary>
''' A report of the repository, as listed to COM clients by the SDK and by a folder.
''' </summary>
Public Class Report
    Inherits EvdaviaObject

End Class
