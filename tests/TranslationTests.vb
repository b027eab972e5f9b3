Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Library
Imports TALMEBEX.LoginController.Services
Imports TALMEBEX.Services.SystemAdministration.BusinessObjects
Imports TALMEBEX.Services.WICAppointmentDetails.BusinessObjects
Imports TALMEBEX.SystemAdmin.Scheduler
Imports TALMEBEX.SystemAdmin.Scheduler.Interface.BusinessEntities
Imports TALMEBEX.WICAppointmentDetails.Interface.BusinessEntities
Imports Xunit

''' <summary>
''' The module's translator service and service data such as the scheduler service sends.
''' </summary>
Public Module SchedulerData

    ''' <summary>
    ''' Shared by every Sample call and never reset, so each generated value differs from every
    ''' other, even across tests.
    ''' </summary>
    Private _next As Integer
    ''' <summary>
    ''' Set by Saved and read by Sample at every nested array, so it stays in force until the next
    ''' Saved call.
    ''' </summary>
    Private _withDeletedRows As Boolean

    ''' <summary>
    ''' A translator service as the module leaves it: ModuleInitializer.Load has the module
    ''' controller register its ten translators.
    ''' </summary>
    Public Function ModuleTranslators() As IEntityTranslatorService
        ' The service is added to the root before the initializer is created and loaded, so that
        ' the translators registered by Load go into the service this method returns.
        Dim root As New WorkItem()
        Dim s As New EntityTranslatorService()
        root.Services.Add(Of IEntityTranslatorService)(s)
        root.Items.AddNew(Of ModuleInitializer)().Load()
        Return s
    End Function

    ''' <summary>
    ''' A saved service record: each property holds a value of its own, on a day of its own, in
    ''' UTC; each list holds three saved records (deleted lists none unless withDeletedRows).
    ''' </summary>
    Public Function Saved(Of T)(Optional ByVal withDeletedRows As Boolean = True) As T
        _withDeletedRows = withDeletedRows
        ' The empty name keeps the top-level record from being taken for a DeletedList.
        Return DirectCast(Sample(GetType(T), ""), T)
    End Function

    Public Function LoadedMasterSchedule() As cMasterScheduleDataSetEntity
        ' Leaves the deleted lists empty, then converts the service record to its client-side
        ' entity.
        Return ModuleTranslators().Translate(Of cMasterScheduleDataSetEntity)(Saved(Of MasterScheduleDataSetEntity)(False))
    End Function

    Public Function LoadedTemplates() As cTemplateDataSetEntity
        Return ModuleTranslators().Translate(Of cTemplateDataSetEntity)(Saved(Of TemplateDataSetEntity)(False))
    End Function

    ''' <summary>
    ''' Each call takes the next counter value, records and arrays included, so numbers skip. For
    ''' example, a record whose first properties are a String and an Integer uses 1 itself, gives
    ''' "text 2" and then 3.
    ''' </summary>
    Private Function Sample(ByVal type As Type, ByVal name As String) As Object
        _next += 1
        ' Nullable types are unwrapped, so an Integer? property still gets an integer.
        Dim plain = If(Nullable.GetUnderlyingType(type), type)
        If plain Is GetType(String) Then Return "text " & _next
        If plain Is GetType(Guid) Then Return Guid.NewGuid()
        If plain Is GetType(Integer) Then Return _next
        ' Booleans alternate with the counter's parity.
        If plain Is GetType(Boolean) Then Return _next Mod 2 = 0
        ' Adds the counter in days to a fixed UTC moment, so no two dates share a day.
        If plain Is GetType(Date) Then Return New Date(2024, 3, 4, 14, 0, 0, DateTimeKind.Utc).AddDays(_next)
        If type.IsArray Then
            ' Three items, unless the property's name ends in DeletedList and deleted rows were
            ' not asked for.
            Dim items = Array.CreateInstance(type.GetElementType(), If(name.EndsWith("DeletedList") AndAlso Not _withDeletedRows, 0, 3))
            For i = 0 To items.Length - 1
                items.SetValue(Sample(type.GetElementType(), ""), i)
            Next
            Return items
        End If
        ' Every other type is treated as a record and needs a parameterless constructor.
        Dim record = Activator.CreateInstance(type)
        ' isNew and isChanged keep their defaults; the stamping test checks what the translator
        ' sets there.
        For Each p In type.GetProperties().Where(Function(x) x.CanWrite AndAlso x.Name <> "isNew" AndAlso x.Name <> "isChanged")
            p.SetValue(record, Sample(p.PropertyType, p.Name), Nothing)
        Next
        Return record
    End Function

    ''' <summary>
    ''' Asserts that every property of actual equals expected's, arrays item by item, leaving out
    ''' the named properties.
    ''' </summary>
    Public Sub AssertSameFields(ByVal expected As Object, ByVal actual As Object, ByVal ParamArray leftOut As String())
        ' leftOut is passed down the recursion, so the named properties are skipped at every
        ' nesting level.
        For Each p In expected.GetType().GetProperties().Where(Function(x) Not leftOut.Contains(x.Name))
            Dim wanted = p.GetValue(expected, Nothing), got = p.GetValue(actual, Nothing)
            ' Arrays must match in length, and each pair of items is then compared property by
            ' property.
            If TypeOf wanted Is Array Then
                Dim wantedItems = DirectCast(wanted, Array), gotItems = DirectCast(got, Array)
                Assert.Equal(wantedItems.Length, gotItems.Length)
                For i = 0 To wantedItems.Length - 1
                    AssertSameFields(wantedItems.GetValue(i), gotItems.GetValue(i), leftOut)
                Next
            Else
                ' Object.Equals treats two Nothings as equal and compares boxed values by value.
                Assert.True(Object.Equals(wanted, got), String.Format("{0}.{1}: {2} came back as {3}", p.DeclaringType.Name, p.Name, wanted, got))
            End If
        Next
    End Sub

End Module

''' <summary>
''' Round-trips sample service records through the module's translators, covering both directions.
''' </summary>
Public Class TranslationTests

    <Fact>
    Public Sub MasterScheduleLoadedAndSentBackKeepsEveryField()
        Dim translators = ModuleTranslators()
        Dim stored = Saved(Of MasterScheduleDataSetEntity)()
        Dim loaded = translators.Translate(Of cMasterScheduleDataSetEntity)(stored)
        ' On load, the service messages arrive in cServiceMessages.
        Assert.Equal(stored.ServiceMessages, loaded.cServiceMessages)
        ' Every other field, through all nested lists, must survive the load and the send-back.
        AssertSameFields(stored, translators.Translate(Of MasterScheduleDataSetEntity)(loaded), "SessionID", "ServiceMessages", "Status")
    End Sub

    <Fact>
    Public Sub TemplatesLoadedAndSentBackKeepEveryField()
        Dim translators = ModuleTranslators()
        Dim stored = Saved(Of TemplateDataSetEntity)()
        Dim loaded = translators.Translate(Of cTemplateDataSetEntity)(stored)
        Assert.Equal(stored.ServiceMessages, loaded.cServiceMessages)
        ' Unlike the master schedule test, Status is compared here too.
        AssertSameFields(stored, translators.Translate(Of TemplateDataSetEntity)(loaded), "SessionID", "ServiceMessages")
    End Sub

    <Fact>
    Public Sub EmptyListsTravelAsEmptyArraysAndBack()
        Dim translators = ModuleTranslators()
        ' A fresh client entity must yield empty arrays, not Nothing, or the Length checks below
        ' would throw.
        Dim sent = translators.Translate(Of MasterScheduleDataSetEntity)(New cMasterScheduleDataSetEntity())
        Assert.All(New Array() {sent.MasterScheduleList, sent.MasterScheduleDeletedList, sent.ScheduleResourceList, sent.ScheduleResourceDeletedList,
                                sent.AppointmentList, sent.AppointmentDeletedList, sent.MasterScheduleUpdateHistoryList, sent.MasterScheduleUpdateHistoryDeletedList},
                   Sub(items) Assert.Equal(0, items.Length))
        ' Gives the return trip a message array rather than Nothing.
        sent.ServiceMessages = {}
        Dim back = translators.Translate(Of cMasterScheduleDataSetEntity)(sent)
        Assert.Empty(back.cMasterScheduleList)
        Assert.Empty(back.cAppointmentDeletedList)
    End Sub

    <Fact>
    Public Sub TranslatingAPairNoTranslatorIsRegisteredForThrows()
        ' No translator is registered for this pair, and the service reports that with
        ' InvalidOperationException.
        Assert.Throws(Of InvalidOperationException)(Sub() ModuleTranslators().Translate(Of CWICAppointmentDetailsDataSetEntity)(New WICAppointmentDetailsDataSetEntity()))
    End Sub

    <Fact>
    Public Sub DayTimesLeftAsLoadedAreSentAsSavedAndEditedOnesAsTheyStand()
        Dim translators = ModuleTranslators()
        Dim stored = Saved(Of MasterScheduleDataSetEntity)()
        ' An unset date must stay unset after the round trip.
        stored.MasterScheduleList(0).MasterScheduleDt = Nothing
        Dim loaded = translators.Translate(Of cMasterScheduleDataSetEntity)(stored)
        ' Local kind, unlike the UTC values in the saved record, shows whether the outgoing value
        ' is converted.
        Dim edited = New Date(2024, 3, 4, 10, 15, 0, DateTimeKind.Local)
        loaded.cMasterScheduleList(0).CloseTimeDateTime = edited

        Dim sent = translators.Translate(Of MasterScheduleDataSetEntity)(loaded).MasterScheduleList(0)

        ' OpenTime was left as loaded, so it goes back equal to the saved value and still in UTC;
        ' CloseTime was edited, so it goes out exactly as set, still in Local kind.
        Assert.Null(sent.MasterScheduleDt)
        Assert.Equal(stored.MasterScheduleList(0).OpenTime, sent.OpenTime)
        Assert.Equal(DateTimeKind.Utc, sent.OpenTime.Value.Kind)
        Assert.Equal(edited, sent.CloseTime.Value)
        Assert.Equal(DateTimeKind.Local, sent.CloseTime.Value.Kind)
    End Sub

    <Fact>
    Public Sub NewRowsAreStampedAsInsertedChangedOnesAsModifiedAndUnchangedOnesKeepTheirStamps()
        Dim translators = ModuleTranslators()
        Dim stored = Saved(Of MasterScheduleDataSetEntity)()
        Dim loaded = translators.Translate(Of cMasterScheduleDataSetEntity)(stored)
        ' Row 0 is edited and a fourth row is added with only an ID, while rows 1 and 2 stay
        ' untouched.
        loaded.cScheduleResourceList(0).DisplayText = "Room 2"
        loaded.cScheduleResourceList.Add(New cScheduleResource With {.ID = Guid.NewGuid()})
        ' This is the staff ID the translator is expected to stamp on new and edited rows.
        Dim user = New LoginService().GetStfpID()

        Dim sent = translators.Translate(Of MasterScheduleDataSetEntity)(loaded).ScheduleResourceList

        ' Only the added row is new, and only the edited row is changed.
        Assert.Equal({False, False, False, True}, sent.Select(Function(r) r.isNew).ToArray())
        Assert.Equal({True, False, False, False}, sent.Select(Function(r) r.isChanged).ToArray())
        ' The edited row keeps its insert stamp and takes the current user as its modifier.
        Assert.Equal(stored.ScheduleResourceList(0).InsertStfpID, sent(0).InsertStfpID)
        Assert.Equal(user, sent(0).ModifyStfpID)
        ' An untouched row keeps both of its modify stamps.
        Assert.Equal(stored.ScheduleResourceList(1).ModifyStfpID, sent(1).ModifyStfpID)
        Assert.Equal(stored.ScheduleResourceList(1).ModifyDt, sent(1).ModifyDt)
        ' The new row gets the current user as both inserter and modifier.
        Assert.Equal(user, sent(3).InsertStfpID)
        Assert.Equal(user, sent(3).ModifyStfpID)
    End Sub

End Class
