' Stands in for DevExpress: the input-mask settings of DevExpress.XtraEditors.Mask.
Namespace DevExpress.XtraEditors.Mask

    Public Enum MaskType
        None
        DateTimeAdvancingCaret
    End Enum

    ''' <summary>
    ''' Mask settings; when UseMaskAsDisplayFormat is set, EditMask is the format the value is shown in.
    ''' </summary>
    Public Class MaskProperties
        Public Property EditMask As String = ""
        Public Property MaskType As MaskType
        Public Property UseMaskAsDisplayFormat As Boolean
        Public Property BeepOnError As Boolean
        Public Property IgnoreMaskBlank As Boolean = True
    End Class

End Namespace
