''' <summary>
''' The evaluation of an unregistered copy.
''' </summary>
Public Module Registration

    ''' <summary>
    ''' Days the evaluation lasts, counted from the first day kept in the esd setting.
    ''' </summary>
    Public Const EXPIRE_DAYS As Integer = 30

End Module
