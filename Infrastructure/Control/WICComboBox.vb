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

        Private Shared ReadOnly SelectedIndexChangedKey As Object = GetType(ComboBox).GetField("SelectedIndexChangedEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)?.GetValue(Nothing)

        ''' <summary>
        ''' Mono workaround: on .NET a bound combo whose FormattingEnabled is set leaves its list's
        ''' position where it is when its selection is cleared, while Mono's ListControl moves the
        ''' list back to its first item. Then only the SelectedIndexChanged event is raised here.
        ''' </summary>
        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            If FormattingEnabled AndAlso SelectedIndex = -1 AndAlso DataManager IsNot Nothing AndAlso SelectedIndexChangedKey IsNot Nothing Then
                CType(Events(SelectedIndexChangedKey), EventHandler)?.Invoke(Me, e)
            Else
                MyBase.OnSelectedIndexChanged(e)
            End If
        End Sub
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
