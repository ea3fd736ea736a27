Imports System.Globalization

Partial Public Module Utility
    ''' <summary>
    ''' Moves to the current payment service, again, the legacy recurring schedules whose earlier move
    ''' failed (FailedMigration and not Migrated): each is created there from its own values for the
    ''' payments it still has to make. A schedule the service takes is marked Migrated and its failure
    ''' cleared; one it refuses keeps FailedMigration with the service's message.
    ''' </summary>
    Public Sub MigrateRecurringPayments()
        Using schedules As New APXRecurringPaymentScheduleManager(Function(db) db.tblAPXRecurringPaymentSchedules.Where(Function(s) s.FailedMigration = True AndAlso Not s.Migrated = True))
            For Each schedule In schedules.ToList()
                Try
                    Dim request As New APXCreateRecurringPaymentRequest
                    With request.paymentSchedule
                        .applicationId = APXConstants.ApplicationID
                        .merchantId = schedule.SelectedMerchantID
                        .payerId = schedule.SelectedPayerID
                        .paymentMethodId = schedule.SelectedPaymentMethodID
                        .description = schedule.Description
                        .notificationEmailTo = schedule.StaffNotificationEmail
                        .recurringAmount = schedule.PaymentAmount.ToString(CultureInfo.InvariantCulture)
                        .totalAmount = schedule.TotalAmount.ToString(CultureInfo.InvariantCulture)
                        .startDate = schedule.NextPaymentDate.ToString("yyyy-MM-dd")
                        .isBasedOnEndDate = True
                        .endDate = schedule.EndDate.ToString("yyyy-MM-dd")
                        .scheduledNumberOfPayments = schedule.NumberOfPayments - schedule.NumberOfSuccessfulPayments
                        .scheduleType = schedule.RecurrencePattern.ToString()
                        .paymentNotificationUrl = APXConstants.APXRecurringPaymentsReturnURL
                    End With
                    Using api As New APXRecurringPayments()
                        api.CreatePaymentSchedule(request)
                    End Using
                    schedule.Migrated = True
                    schedule.FailedMigration = False
                    schedule.FailedMigrationMessage = String.Empty
                Catch ex As Exception
                    schedule.FailedMigrationMessage = ex.Message
                End Try
                schedules.Save(schedule)
            Next
        End Using
    End Sub
End Module
