''' <summary>
''' Converts a late-bound SDK collection into a Collection of wrapper objects. Each wrapper carries
''' the source item's ID and Name and the item itself, so callers such as Folder and SDK can hand
''' out plain objects and still reach back into the wrapped item through BaseObject.
''' </summary>
Friend Module COMWrapperWorkerProcs

    Public Enum eEvdaviaObjectType
        eReport = 1
        eFolder
    End Enum

    ''' <summary>
    ''' Always returns a Collection, empty when EvdaviaCollection is Nothing. Items keep the
    ''' source order.
    ''' </summary>
    Public Function GetVB6CollectionFromEvdaviaCollection(ByRef EvdaviaCollection As Object, ObjectType As eEvdaviaObjectType, Optional IncludeDescriptionProperty As Boolean = False) As Collection

        Dim colnReturn As Collection

        Dim objItem As Object

        Dim objEvdaviaObject As EvdaviaObject

        colnReturn = New Collection

        If Not EvdaviaCollection Is Nothing Then
            For Each objItem In EvdaviaCollection
                ' The type chosen here decides which extra members the caller gets; for example,
                ' eFolder yields Folder items, whose Reports call reads the wrapped item again.
                If ObjectType = eEvdaviaObjectType.eFolder Then
                    objEvdaviaObject = New Folder
                ElseIf ObjectType = eEvdaviaObjectType.eReport Then
                    objEvdaviaObject = New Report
                Else
                    ' Values outside the enum fall back to a plain EvdaviaObject.
                    objEvdaviaObject = New EvdaviaObject
                End If

                ' ID and Name are read late-bound, so an item lacking either member fails at run
                ' time rather than at compile time.
                objEvdaviaObject.id = objItem.ID
                objEvdaviaObject.Name = objItem.Name
                objEvdaviaObject.BaseObject = objItem
                colnReturn.Add(objEvdaviaObject)
            Next
        End If

        GetVB6CollectionFromEvdaviaCollection = colnReturn

    End Function

End Module
