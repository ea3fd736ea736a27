' Writes timestamped debug log lines and times named operations. TraceStart gives each operation a
' new Guid and records its name and start time in two shared dictionaries, each guarded by its own
' lock. Trace later reads and removes both entries, then logs the start time and elapsed
' milliseconds under the Performance category. Output happens only while debug mode is enabled.
' Call Trace once per Guid after TraceStart.
Imports System.Runtime.CompilerServices
Imports LinqLayer.Logging.Log.App

Namespace Logging

    Public Class Log

#Region "Declarations"

        ''' <summary>
        ''' nameLock guards TraceNames and startLock guards TraceStartCache. The methods take them
        ''' one after the other and never nest them.
        ''' </summary>
        Private Shared nameLock As New Object
        Private Shared startLock As New Object

        Public Enum Category
            Core
            Network
            Stream
            FileSystem
            Database
            Data
            Form
            Control
            ComboBox
            Button
            TextBox
            RichTextBox
            SmartCombo
            RichTextEditor
            MultiColumnListBox
            ListBox
            Schedule
            MonthCalendar
            Queue
            Performance
        End Enum

        Public Enum EventType
            None
            Idle
            Running
            Faulted
            Exception
            Sending
            Sent
            Receiving
            Received
            Waiting
            Processing
            Showing
            Shown
            Closing
            Closed
            Adding
            Added
            Removing
            Removed
            Finished
            Fetching
            Fetched
            TraceStart
            TraceFinish
        End Enum

#End Region

#Region "  Properties "

        ''' <summary>
        ''' There is no separate flag: debug mode is on exactly when Utility's print delegate is
        ''' set.
        ''' </summary>
        Public Shared ReadOnly Property IsDebugModeEnabled() As Boolean
            Get
                Return Utility._debugPrintDele IsNot Nothing
            End Get
        End Property

        Private Shared Property TraceNames As New Dictionary(Of Guid, String)
        Private Shared Property TraceStartCache As New Dictionary(Of Guid, DateTime)

#End Region

#Region " Methods "

        Public Shared Sub Info(ByVal application As Log.App, ByVal cat As Category, ByVal typ As EventType, info As String)


            ' Each name is lowercased by Desc, giving lines like
            ' "[aimi][performance][tracefinish]-[date] : text" with a 12-hour timestamp.
            If IsDebugModeEnabled Then Utility.DebugPrint("[{0}][{1}][{2}]-[{3}] : {4}".FormatA(Desc(application), Desc(cat), Desc(typ), Date.Now.ToString("MM-dd-yyyy hh:mm:ss tt"), info))

        End Sub

        Public Shared Sub Trace(ByVal application As Log.App, ByVal guid As Guid)

            ' The end time is captured before taking any lock, so time spent waiting for a lock is
            ' not counted.
            Dim endTime As Date = Date.Now
            Dim identifier As String
            SyncLock nameLock
                ' The dictionary indexer throws if the Guid was never started or was already
                ' passed to Trace.
                identifier = TraceNames(guid)
                TraceNames.Remove(guid)
            End SyncLock

            Dim startTime As Date
            SyncLock startLock
                startTime = TraceStartCache(guid)
                TraceStartCache.Remove(guid)
            End SyncLock

            ' Both entries are removed even when debug mode is off, so the dictionaries don't keep
            ' growing.
            Dim trace As TimeSpan = endTime.Subtract(startTime)

            If IsDebugModeEnabled Then Log.Info(application, Category.Performance, EventType.TraceStart, String.Format("{0} : {1}", identifier, startTime.ToString("h:mm:ss.ff t")))
            ' With "#,##0.00", an elapsed time of 1234.5 ms prints as "1,234.50 ms".
            If IsDebugModeEnabled Then Log.Info(application, Category.Performance, EventType.TraceFinish, String.Format("{0} : {1} ms", identifier, trace.TotalMilliseconds.ToString("#,##0.00")))


        End Sub

        Public Shared Function TraceStart(ByVal identifier As String) As Guid

            Dim id As Guid = Guid.NewGuid
            SyncLock nameLock
                TraceNames.Add(id, identifier)
            End SyncLock
            SyncLock startLock
                TraceStartCache.Add(id, Date.Now)
            End SyncLock
            Return id

        End Function

        ''' <summary>
        ''' Reads the elapsed time without removing either entry, so Trace can still be called later
        ''' with the same Guid.
        ''' </summary>
        Private Shared Function TraceStop(ByVal id As Guid) As TimeSpan

            Dim endTime As Date = Date.Now
            Dim startTime As Date
            SyncLock startLock
                startTime = TraceStartCache(id)
            End SyncLock
            Return endTime.Subtract(startTime)

        End Function

        ''' <summary>
        ''' Enum.GetName returns Nothing for an undefined value, so ToLower would then throw.
        ''' </summary>
        Private Shared Function Desc(ByVal a As App) As String
            Return System.Enum.GetName(GetType(App), a).ToLower
        End Function

        Private Shared Function Desc(ByVal c As Category) As String
            Return System.Enum.GetName(GetType(Category), c).ToLower
        End Function

        Private Shared Function Desc(ByVal t As EventType) As String
            Return System.Enum.GetName(GetType(EventType), t).ToLower
        End Function

#End Region


        Public Enum App
            PelriNorPro
            Aimi
            QuickBooks
            Outlook
            LacerteSync
            Excel
            ProFile
            Xero
            Demandforce
            DatabaseMaintenance
            BackupUtility
            ServiceHost
            PrintToOtp
            PrintDriverInstaller
        End Enum

    End Class

End Namespace
