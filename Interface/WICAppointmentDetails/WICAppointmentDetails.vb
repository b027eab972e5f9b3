Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Library.EntityTranslators
Imports TALMEBEX.Services.WICAppointmentDetails.BusinessObjects
Imports TALMEBEX.WICAppointmentDetails.Interface.BusinessEntities

Namespace WICAppointmentDetails.Interface.BusinessEntities

    ''' <summary>
    ''' The expected durations of the WIC appointment types, per clinic.
    ''' </summary>
    Public Class CWICAppointmentDetailsDataSetEntity
        ''' <summary>
        ''' Starts empty, so a new entity translates to an empty array rather than failing.
        ''' </summary>
        Public Property cAppointmentDurationList As New ClientList(Of cAppointmentDuration)
    End Class

    ''' <summary>
    ''' How long an appointment of one WIC type takes at one clinic, in minutes.
    ''' </summary>
    Public Class cAppointmentDuration
        Public Property AppointmentTypeCd As String
        Public Property Cln_ID As Guid
        Public Property ExpectedDurationCd As Integer
        Public Property ShortName As String
    End Class

End Namespace

Namespace WICAppointmentDetails.EntityTranslators

    ''' <summary>
    ''' Translates the WIC appointment details between the service and the client.
    ''' </summary>
    Public Class WICAppointmentDetailsDataSetTranslator
        Inherits EntityMapperTranslator(Of CWICAppointmentDetailsDataSetEntity, WICAppointmentDetailsDataSetEntity)

        ''' <summary>
        ''' Builds a new service object and a new AppointmentDuration for each entry, copying the
        ''' four fields one by one. The list must not be Nothing, since Select on Nothing throws.
        ''' Order is kept, so index i of the array matches entry i of the list.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As CWICAppointmentDetailsDataSetEntity) As WICAppointmentDetailsDataSetEntity
            Return New WICAppointmentDetailsDataSetEntity With {
                .AppointmentDurationList = value.cAppointmentDurationList.Select(Function(d) New AppointmentDuration With {
                    .AppointmentTypeCd = d.AppointmentTypeCd, .Cln_ID = d.Cln_ID, .ExpectedDurationCd = d.ExpectedDurationCd, .ShortName = d.ShortName}).ToArray()}
        End Function

        ''' <summary>
        ''' This is the reverse copy: each service duration becomes a fresh cAppointmentDuration in
        ''' a new ClientList, so later edits on the client do not touch the service object. The
        ''' service must send an array, even an empty one, since Select on Nothing throws.
        ''' </summary>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As WICAppointmentDetailsDataSetEntity) As CWICAppointmentDetailsDataSetEntity
            Return New CWICAppointmentDetailsDataSetEntity With {
                .cAppointmentDurationList = New ClientList(Of cAppointmentDuration)(value.AppointmentDurationList.Select(Function(d) New cAppointmentDuration With {
                    .AppointmentTypeCd = d.AppointmentTypeCd, .Cln_ID = d.Cln_ID, .ExpectedDurationCd = d.ExpectedDurationCd, .ShortName = d.ShortName}))}
        End Function

    End Class

End Namespace
