Namespace Control

    Public Enum AcceptedType
        [String]
        Custom_List
    End Enum

    ''' <summary>
    ''' The program's combo box, carrying the list settings its screens set in the designer.
    ''' </summary>
    Public Class WICComboBox
        Inherits ComboBox

        Public Property AllowNull As Boolean
        Public Property MyList As IList
        Public Property MyActiveList As IList
        Public Property [ReadOnly] As Boolean
        Public Property Type As AcceptedType
    End Class

    ''' <summary>
    ''' The program's time editor; its Readonly is the editor's Properties.ReadOnly.
    ''' </summary>
    Public Class WICTimeEditor
        Inherits DevExpress.XtraEditors.TimeEdit

        Public Property [ReadOnly] As Boolean
            Get
                Return Properties.ReadOnly
            End Get
            Set(value As Boolean)
                Properties.ReadOnly = value
            End Set
        End Property
    End Class

End Namespace
