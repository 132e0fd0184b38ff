Public Class Folder
    Inherits EvdaviaObject

    ''' <summary>
    ''' Reads the wrapped SDK folder on each call. BaseObject is set only when the Folder comes
    ''' from GetVB6CollectionFromEvdaviaCollection.
    ''' </summary>
    Public Function Reports() As Collection

        With BaseObject
            Reports = GetVB6CollectionFromEvdaviaCollection(.Reports, eEvdaviaObjectType.eReport, True)
        End With

    End Function

    Public Function PublishedReports() As Collection

        With BaseObject
            PublishedReports = GetVB6CollectionFromEvdaviaCollection(.PublishedReports, eEvdaviaObjectType.eReport, True)
        End With

    End Function

End Class
