' Stands in for DevExpress: the editors' settings objects (their Properties) of DevExpress.XtraEditors.Repository.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Mask

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>
    ''' Settings of a text editor. ReadOnly, MaxLength and TextEditStyle reach the editor's text box.
    ''' </summary>
    Public Class RepositoryItemTextEdit
        Implements ISupportInitialize

        Friend Owner As TextEdit
        Private _readOnly As Boolean
        Private _maxLength As Integer
        Private _textEditStyle As TextEditStyles

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value
                Owner?.SyncBox()
            End Set
        End Property

        Public Property MaxLength As Integer
            Get
                Return _maxLength
            End Get
            Set(value As Integer)
                _maxLength = value
                Owner?.SyncBox()
            End Set
        End Property

        Public Property TextEditStyle As TextEditStyles
            Get
                Return _textEditStyle
            End Get
            Set(value As TextEditStyles)
                _textEditStyle = value
                Owner?.SyncBox()
            End Set
        End Property

        Public Property HideSelection As Boolean = True
        Public Property AllowNullInput As DefaultBoolean
        Public Property NullText As String = ""
        Public Property EditValueChangedFiringMode As EditValueChangedFiringMode
        Public ReadOnly Property Buttons As New EditorButtonCollection
        Public ReadOnly Property DisplayFormat As New FormatInfo
        Public ReadOnly Property EditFormat As New FormatInfo
        Public ReadOnly Property Mask As New MaskProperties

        ''' <summary>
        ''' The format a value is shown in: the mask when it serves as display format, else DisplayFormat, else fallback.
        ''' </summary>
        Friend Function ShownFormat(fallback As String) As String
            If Mask.UseMaskAsDisplayFormat AndAlso Mask.EditMask <> "" Then Return Mask.EditMask
            If DisplayFormat.FormatString <> "" Then Return DisplayFormat.FormatString
            Return fallback
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemTimeEdit
        Inherits RepositoryItemTextEdit
    End Class

    Public Class RepositoryItemPopupBase
        Inherits RepositoryItemTextEdit

        ''' <summary>
        ''' PopupSizeable, ShowPopupCloseButton and CloseUpKey are only stored. The popup that
        ''' PopupBaseEdit builds is a borderless form with no size grip or close button, and only
        ''' Escape closes it from the keyboard, whatever these hold. In DevExpress these settings
        ''' take effect.
        ''' </summary>
        Public Property PopupSizeable As Boolean = True
        Public Property ShowPopupCloseButton As Boolean = True
        Public Property CloseOnOuterMouseClick As Boolean = True
        Public Property CloseUpKey As KeyShortcut
    End Class

    ''' <summary>
    ''' Date editor settings; MinValue and MaxValue bound the dates a user can enter.
    ''' </summary>
    Public Class RepositoryItemDateEdit
        Inherits RepositoryItemPopupBase

        Public Property MinValue As Date = Date.MinValue
        Public Property MaxValue As Date = Date.MaxValue
        Public ReadOnly Property VistaTimeProperties As New RepositoryItemTimeEdit
    End Class

    Public Class RepositoryItemLookUpEdit
        Inherits RepositoryItemPopupBase

        Public Property DataSource As Object
        Public Property ValueMember As String = ""
        Public Property DisplayMember As String = ""
        ''' <summary>
        ''' ShowHeader, ShowFooter and Columns are only stored. The stub's lookup drop-down is a
        ''' ListBox that ignores them, while in DevExpress they set the header, footer and columns
        ''' of the lookup grid.
        ''' </summary>
        Public Property ShowHeader As Boolean = True
        Public Property ShowFooter As Boolean = True
        Public ReadOnly Property Columns As New Collection(Of LookUpColumnInfo)
    End Class

    Public Class RepositoryItemPopupContainerEdit
        Inherits RepositoryItemPopupBase

        Private _popupControl As PopupContainerControl

        Public Property CloseOnLostFocus As Boolean = True

        ''' <summary>
        ''' The container shown in the popup; it stays hidden where the designer placed it.
        ''' </summary>
        Public Property PopupControl As PopupContainerControl
            Get
                Return _popupControl
            End Get
            Set(value As PopupContainerControl)
                _popupControl = value
                If value IsNot Nothing Then value.Visible = False
            End Set
        End Property
    End Class

End Namespace
