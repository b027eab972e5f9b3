''' <summary>
''' Interface for the Master Schedule module
''' </summary>
''' <remarks></remarks>
Public Interface IMasterSchedule

    Sub BindData()

    Sub RefreshAfterSave()

    Sub Disable()

    Function Validated() As Boolean

    Sub FocusReset()

    ''' <summary>
    ''' Callers should pair SuspendLayout with a later ResumeLayout.
    ''' </summary>
    Sub SuspendLayout()

    Sub ResumeLayout()

    Sub UpdateTimeRulerInterval()

    Sub CleanUp()

End Interface
