Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities

Namespace LAClinicCountiesController.Interface.Services

    ''' <summary>
    ''' Reads the local agencies' clinics.
    ''' </summary>
    Public Interface ILocalAgencyService

        Function GetClinic(ByVal clinicId As Guid) As cClinicList

        ''' <summary>
        ''' The clinics of one local agency, or of all when laid is left out; withBlankItem puts an
        ''' empty entry first, activeOnly leaves out closed clinics.
        ''' </summary>
        Function GetMyClinics(ByVal withBlankItem As Boolean, ByVal activeOnly As Boolean, Optional ByVal laid As Guid = Nothing) As ClientList(Of cClinicList)

    End Interface

End Namespace

Namespace LAClinicCountiesController.Interface.BusinessEntities

    ''' <summary>
    ''' A clinic; ScheduleIntervalNr is the length of its schedule's time slots in minutes.
    ''' </summary>
    Public Class cClinicList
        Public Property ID As Guid
        Public Property Name As String
        Public Property ScheduleIntervalNr As Integer?
    End Class

End Namespace
