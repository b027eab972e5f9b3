' Stand-in for the local agency service: answers the clinics of the stand-in data file.
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.StandIn

Namespace LAClinicCountiesController.Services

    Public Class LocalAgencyService
        Implements ILocalAgencyService

        Public Function GetClinic(ByVal clinicId As Guid) As cClinicList Implements ILocalAgencyService.GetClinic
            Return ToClinic(StandInData.Root.<Clinics>.<Clinic>.Single(Function(c) Guid.Parse(c.@ID) = clinicId))
        End Function

        Public Function GetMyClinics(ByVal withBlankItem As Boolean, ByVal activeOnly As Boolean, Optional ByVal laid As Guid = Nothing) As ClientList(Of cClinicList) Implements ILocalAgencyService.GetMyClinics
            Dim clinics As New ClientList(Of cClinicList)
            If withBlankItem Then clinics.Add(New cClinicList With {.Name = ""})
            clinics.AddRange(From c In StandInData.Root.<Clinics>.<Clinic>
                             Where (laid = Guid.Empty OrElse Guid.Parse(c.@LAID) = laid) AndAlso (Not activeOnly OrElse IsActive(c))
                             Select ToClinic(c))
            Return clinics
        End Function

        Private Shared Function ToClinic(ByVal clinic As XElement) As cClinicList
            Return New cClinicList With {.ID = Guid.Parse(clinic.@ID), .Name = clinic.@Name, .ScheduleIntervalNr = CInt(clinic.@ScheduleIntervalNr)}
        End Function

    End Class

End Namespace
