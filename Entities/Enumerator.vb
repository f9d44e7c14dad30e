Public Class Enumerator
    ' What a Save is asked to do with an entity: UPDATED, _actualizacion and APPROVED change a
    ' stored row, the others store a new one.
    Public Enum StatusType
        Active = 1
        InProcess
        SAVED
        UPDATED
        _insertar
        _actualizacion
        AC
        EA
        INSERTED
        APPROVED
    End Enum

    ' The state of a mobile order: NUEVO until it is invoiced.
    Public Enum StateType
        NUEVO
    End Enum
End Class
