' An entity whose StatusType some callers set as enuStatusType: one value under two names.
Public MustInherit Class EnuStatusEntity
    Public Property StatusType As Enumerator.StatusType

    Public Property enuStatusType As Enumerator.StatusType
        Get
            Return StatusType
        End Get
        Set(value As Enumerator.StatusType)
            StatusType = value
        End Set
    End Property
End Class
