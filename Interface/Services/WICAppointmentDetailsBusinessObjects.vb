Namespace Services.WICAppointmentDetails.BusinessObjects

    ''' <summary>
    ''' The expected durations of the WIC appointment types, per clinic, as the service sends them.
    ''' </summary>
    Public Class WICAppointmentDetailsDataSetEntity
        Public Property AppointmentDurationList As AppointmentDuration()
    End Class

    Public Class AppointmentDuration
        Public Property AppointmentTypeCd As String
        Public Property Cln_ID As Guid
        Public Property ExpectedDurationCd As Integer
        Public Property ShortName As String
    End Class

End Namespace
