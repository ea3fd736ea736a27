' Collects general-purpose extension methods for the data layer: starting tasks that report their
' exceptions, copying streams, checking file and folder locks, string conversion and hashing,
' Nothing/DBNull checks, weekend and holiday date checks, and lookup of external GUIDs for contact
' records. Most members are stateless wrappers around framework calls or helpers from other
' modules. The only shared state is three module-level dictionaries, one per ExtIDType, that
' GetContactExtID fills, so each record's identifier is read or created in the database once per
' process and then served from memory. SkipDaysOff relies on IsWeekend and IsHoliday, and ToRTF
' and FromRTF both decide through IsRTF.
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports System.Reflection
Imports System.Threading

Public Module ExtensionMethods
    ''' <summary>
    ''' Each cache maps a record id to its external identifier. This module only adds entries and
    ''' never removes them, so a value is reused for the rest of the process once it has been
    ''' fetched or created.
    ''' </summary>
    Private contactExtIDCache As New Dictionary(Of Integer, Guid)
    Private alternateExtIDCache As New Dictionary(Of Integer, Guid)
    Private dependantExtIDCache As New Dictionary(Of Integer, Guid)

    ''' <summary>
    ''' Selects the table, key column and cache that GetContactExtID uses.
    ''' </summary>
    Public Enum ExtIDType
        Contact
        Alternate
        Dependant
    End Enum

    <Extension()>
    Public Function Start(ByVal factory As TaskFactory, ByVal action As Action) As Task
        ' The returned task is the original one, not the continuation. Callers waiting on it still
        ' observe its exception, while the continuation separately passes any AggregateException
        ' to HandleExceptionXML.
        Dim res = New Task(action)
        res.ContinueWith(Sub(tsk)
                             If tsk.Exception IsNot Nothing Then
                                 HandleExceptionXML(tsk.Exception)
                             End If
                         End Sub)
        res.Start()
        Return res
    End Function

    <Extension()>
    Public Function Start(Of T)(ByVal factory As TaskFactory, ByVal action As Func(Of T)) As Task
        ' The method is declared As Task, so callers must cast the result to Task(Of T) to read
        ' its Result.
        Dim res = New Task(Of T)(action)
        res.ContinueWith(Sub(tsk)
                             If tsk.Exception IsNot Nothing Then
                                 HandleExceptionXML(tsk.Exception)
                             End If
                         End Sub)
        res.Start()
        Return res
    End Function

    <Extension>
    Public Function GetBytes(ByVal s As String) As Byte()
        ' ASCII encoding turns every character outside 0–127 into a '?' byte, so non-ASCII text
        ' does not round-trip through GetString.
        Return System.Text.Encoding.ASCII.GetBytes(s)
    End Function

    <Extension>
    Public Sub CopyTo(ByVal inStream As IO.Stream, ByVal outStream As IO.Stream)

        ' A VB array bound is the upper index, so this buffer holds 8193 bytes. Starting bytesRead
        ' at -1 makes the loop read at least once, and the loop stops when Read returns 0 at the
        ' end of the stream.
        Dim buffer(8192) As Byte
        Dim bytesRead As Integer = -1
        While bytesRead <> 0
            bytesRead = inStream.Read(buffer, 0, buffer.Length)
            If bytesRead > 0 Then
                outStream.Write(buffer, 0, bytesRead)
            End If
        End While
    End Sub

    <Extension>
    Public Function Locked(ByVal f As IO.FileInfo) As Boolean
        If Not f.Exists Then
            Return False
        End If

        ' A read-only file cannot be opened for writing. It is reported as unlocked here so that
        ' the failed open below does not count it as locked.
        If f.IsReadOnly Then Return False

        ' Opening for write with FileShare.None succeeds only when no other handle is open. Any
        ' exception, not only an IOException, is reported as locked.
        Try
            f.Open(IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.None).Close()
            Return False
        Catch ioEx As IO.IOException
            Return True
        Catch ex As Exception
            Return True
        End Try
    End Function

    <Extension>
    Public Function Locked(ByVal d As IO.DirectoryInfo) As Boolean

        If Not d.Exists Then
            Return False
        End If

        Try
            ' DirectoryInfo.MoveTo updates FullName, so the second move strips the three added
            ' characters again. For example, C:\data becomes C:\datatmp and then C:\data. An
            ' exception from either rename is reported as locked.
            d.MoveTo(d.FullName & "tmp")
            d.MoveTo(d.FullName.Substring(0, d.FullName.Length - 3))
            Return False
        Catch ex As Exception
            Return True
        End Try
    End Function

    <Extension()>
    Public Function Encrypt(ByVal s As String) As String
        ' Nothing is encrypted as an empty string, so callers always get cipher text back.
        If s Is Nothing Then s = String.Empty
        Return otCryptoProvider.otCipher.EncryptString(s)
    End Function

    <Extension()>
    Public Function Decrypt(ByVal s As String) As String
        ' Nothing or empty input returns an empty string without any decryption. If DecryptString
        ' throws, the exception is swallowed and the input text is returned unchanged.
        Dim decvalue As String = CType(Utility.nz(s, String.Empty), String)
        If decvalue <> String.Empty Then
            Try
                decvalue = DirectCast(otCryptoProvider.otCipher.DecryptString(decvalue), String)
            Catch ex As Exception

            End Try
        End If
        Return decvalue
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToDelimitedString(l As Generic.List(Of Int32), Optional ByVal delimiter As String = ",") As String
        ' The delimiter goes before every item except the first, because s is empty only before
        ' the first item. For example, {3, 7, 12} gives "3,7,12", and an empty list gives "".
        Dim s As String = ""

        For Each i As Integer In l
            If s <> "" Then
                s &= delimiter
            End If
            s &= i.ToString()
        Next

        Return s
    End Function

    <Extension()>
    Public Function IsNullOrEmpty(ByVal s As String) As Boolean
        Return String.IsNullOrEmpty(s)
    End Function

    <Extension()>
    Public Function IsNull(Of T)(ByVal obj As T) As Boolean
        ' Boxing to Object lets this test work for any T, treating both Nothing and DBNull.Value
        ' as null.
        Return DirectCast(obj, Object) Is Nothing OrElse IsDBNull(DirectCast(obj, Object))
    End Function

    <Extension()>
    Public Function IfNull(Of T)(ByVal o As T, ByVal Null As T) As T

        ' Returns the fallback for Nothing or DBNull. For example, a DBNull field with a fallback
        ' of 0 yields 0.
        If DirectCast(o, Object) Is Nothing OrElse IsDBNull(DirectCast(o, Object)) Then
            Return [Null]
        Else
            Return o
        End If
    End Function

    <Extension()>
    Public Function AsType(Of T)(ByVal obj As Object) As T
        ' Convert.ChangeType does the conversion, so "42".AsType(Of Integer) returns 42. Input
        ' that cannot be converted throws instead of returning a default.
        Return CType(Convert.ChangeType(obj, GetType(T)), T)
    End Function

    <Extension()>
    Public Function SQLSafe(ByVal sql As String) As String
        ' Doubles each single quote so the text fits inside a quoted SQL literal. For example,
        ' it's becomes it''s.
        Return sql.Replace("'", "''")
    End Function

    <Extension()>
    Public Function IsRTF(ByVal s As String) As Boolean
        Return IsTextRTF(s)
    End Function

    <Extension()>
    Public Function ToRTF(ByVal s As String) As String
        ' Text that is already RTF passes through unchanged, so calling ToRTF twice does not wrap
        ' the text twice.
        Return If(IsRTF(s), s, ConvertToRTF(s, "", 0.0F))
    End Function

    <Extension()>
    Public Function FromRTF(ByVal s As String) As String
        ' Plain text is returned as it is; only RTF goes through ConvertFromRTF.
        Return If(IsRTF(s), ConvertFromRTF(s), s)
    End Function

    <Extension()>
    Public Function GetString(ByVal buffer As Byte()) As String
        Return System.Text.Encoding.ASCII.GetString(buffer)
    End Function

    <Extension()>
    Public Function CalculateMD5(ByVal s As String) As String
        ' Hashes the ASCII bytes of s and writes each of the 16 hash bytes as two lowercase hex
        ' digits, giving a 32-character string.
        Dim result As String = String.Empty
        Using md5 = New System.Security.Cryptography.MD5CryptoServiceProvider()
            Dim hashed = System.Text.Encoding.ASCII.GetBytes(s)
            hashed = md5.ComputeHash(hashed)
            For Each b In hashed
                result &= b.ToString("x2")
            Next
            hashed = Nothing
        End Using
        Return result
    End Function

    <Extension()>
    Public Function CalculateMD5(ByVal data As Byte()) As String
        Dim result As String = String.Empty
        Using md5 = New System.Security.Cryptography.MD5CryptoServiceProvider()
            data = md5.ComputeHash(data)
            For Each b In data
                result &= b.ToString("x2")
            Next
            data = Nothing
        End Using
        Return result
    End Function

    <Extension()>
    Public Function ToBase64String(ByVal instring As String) As String
        ' Pairs with FromBase64String through ASCII, so a round trip is exact only for ASCII text.
        ' Input that is not valid Base64 throws FormatException in the reverse direction.
        Return Convert.ToBase64String(GetBytes(instring))
    End Function

    <Extension()>
    Public Function FromBase64String(ByVal inString As String) As String
        Return GetString(Convert.FromBase64String(inString))
    End Function

    <Extension()>
    Public Function IsNumeric(ByVal s As String) As Boolean
        ' Commas are dropped first so grouped numbers pass: "1,234" parses as Integer 1234, and
        ' "1,234.5" goes to Double. Without a dot, Integer.TryParse decides, so "12345678901"
        ' returns False. Nothing throws at Replace.
        s = s.Replace(",", "")
        If s.Contains(".") Then
            Dim res As Double = 0
            Return Double.TryParse(s, res)
        Else
            Dim res As Integer = 0
            Return Integer.TryParse(s, res)
        End If
    End Function

    <Extension()>
    Public Function IsNumeric(ByVal c As Char) As Boolean
        Dim num As Integer = Nothing
        ' True only when the single character parses as an integer, that is, a digit.
        Return Integer.TryParse(c.ToString(), num)
    End Function

    <Extension()>
    Public Function ContainsAny(Of TSource)(ByVal source As IEnumerable(Of TSource), ByVal value As IEnumerable(Of TSource)) As Boolean
        ' Returns on the first value found in source. An empty value sequence returns False.
        ' Source is searched again for each value.
        For Each v In value
            If source.Contains(v) Then Return True
        Next
        Return False
    End Function

    <Extension()>
    Public Function Combine(ByVal SourceDir As String, ByVal RelativePath As String) As String
        Return My.Computer.FileSystem.CombinePath(SourceDir, RelativePath)
    End Function

    <Extension()>
    Public Function FormatA(ByVal base As String, ByVal arg As Object) As Object
        ' The formatted string is returned typed as Object.
        Return String.Format(base, arg)
    End Function

    <Extension()>
    Public Function FormatA(ByVal base As String, ByVal ParamArray args() As Object) As Object
        Return String.Format(base, args)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub Kill(ByVal t As System.Threading.Thread)
        Try
            If t Is Nothing Then Exit Sub
            If t.IsAlive Then
                If t.ManagedThreadId <> Thread.CurrentThread.ManagedThreadId Then
                    t.Abort()
                    t.Join()
                    t = Nothing
                End If
            End If
        Catch secEx As System.Security.SecurityException
            secEx.GetHashCode()
        Catch sEx As System.Threading.ThreadStateException
            sEx.GetHashCode()
        Catch ex As Exception
            DebugPrint(String.Format("{0} : {1}", t.Name, ex.Message))
        End Try
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Function IsValidFileName(ByVal path As String) As Boolean
        ' The last segment is checked against file-name rules, and the joined remainder against
        ' the looser path rules. For example, dir\a?.txt fails on Windows because '?' is invalid
        ' in a file name. A path with no separator is checked entirely as a file name.
        Dim Elements As String() = path.Split(IO.Path.DirectorySeparatorChar)

        If Elements.Length > 1 Then
            Dim fname As String = Elements(Elements.Length - 1)
            Dim fpath As String = String.Join(IO.Path.DirectorySeparatorChar, Elements, 0, Elements.Length - 1)

            For Each invalid As Char In IO.Path.GetInvalidFileNameChars()
                If fname.Contains(invalid) Then Return False
            Next

            For Each invalid As Char In IO.Path.GetInvalidPathChars()
                If fpath.Contains(invalid) Then Return False
            Next

            Return True
        Else
            For Each invalid As Char In IO.Path.GetInvalidFileNameChars()
                If path.Contains(invalid) Then Return False
            Next

            Return True
        End If
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetValue(o As Object, propert As String) As Object

        ' Looks up a public instance property by its exact name. A missing property throws an
        ' ArgumentException naming both the property and the type; a Nothing object throws
        ' NullReferenceException.
        Dim prop = o.GetType.GetProperty(propert)

        If prop IsNot Nothing Then
            Return prop.GetValue(o)
        Else
            Throw New ArgumentException(String.Format("The property '{0}' does not exist on the object '{1}'", propert, o.GetType.Name))
        End If

    End Function

    <Extension()>
    Public Function HasValue(ByVal source As Date) As Boolean
        ' These two fixed tick values are treated as placeholders meaning "no date". Every other
        ' date, including Date.MinValue, counts as having a value.
        Return source <> New Date(621355968000000000) AndAlso source <> New Date(599266080000000000)
    End Function

    <Extension()>
    Public Function HasNullValue(ByVal source As Date?) As Boolean
        ' True when the nullable is Nothing or holds one of the placeholder dates.
        Return Not source.HasValue OrElse Not HasValue(source.Value)
    End Function

    <Extension()>
    Public Function IsWeekend(ByVal dt As Date) As Boolean
        Return (dt.DayOfWeek = DayOfWeek.Saturday Or dt.DayOfWeek = DayOfWeek.Sunday)
    End Function

    <Extension()>
    Public Function IsWeekend(ByVal dt? As Date) As Boolean
        If dt.HasValue Then Return dt.Value.IsWeekend
        Return False
    End Function

    <Extension()>
    Public Function IsHoliday(ByVal dt As Date, Optional ByVal FederalOnly As Boolean = False) As Boolean
        Dim HolidayManager As HolidayManager

        If FederalOnly = True Then
            ' A new HolidayManager is built on every call. With FederalOnly set, 1 goes to its
            ' constructor and the flag is also passed on to IsHoliday.
            HolidayManager = New HolidayManager(1)
        Else
            HolidayManager = New HolidayManager()
        End If

        Return HolidayManager.IsHoliday(dt, FederalOnly)
    End Function

    <Extension()>
    Public Function IsHoliday(ByVal dt? As Date, Optional ByVal FederalOnly As Boolean = False) As Boolean
        If dt.HasValue Then Return dt.Value.IsHoliday(FederalOnly)
        Return False
    End Function

    <Extension()>
    Public Function SkipDaysOff(ByVal dtDate As Date, ByVal SkipDaysOffType As ProjectDates.enumSkipDaysOff, Optional ByVal FederalOnly As Boolean = False) As Date
        ' Steps one day at a time until the date is neither a weekend nor a holiday. For example,
        ' going forward from a Saturday moves to Sunday and then to Monday if Monday is not a
        ' holiday. Going backward from a Sunday gives Friday. Working days and unmatched enum
        ' values are returned unchanged. Each step builds a fresh HolidayManager.
        Select Case SkipDaysOffType
            Case ProjectDates.enumSkipDaysOff.SkipFoward
                Do While dtDate.IsWeekend Or dtDate.IsHoliday(FederalOnly)
                    dtDate = dtDate.AddDays(1)
                Loop
            Case ProjectDates.enumSkipDaysOff.SkipBackward
                Do While dtDate.IsWeekend Or dtDate.IsHoliday(FederalOnly)
                    dtDate = dtDate.AddDays(-1)
                Loop
        End Select
        Return dtDate
    End Function

    <Extension()>
    Public Function SkipDaysOff(ByVal dtDate As Date?, ByVal SkipDaysOffType As ProjectDates.enumSkipDaysOff, Optional ByVal FederalOnly As Boolean = False) As Date?
        ' Nothing returns Nothing; otherwise the loops use the nullable IsWeekend and IsHoliday
        ' overloads.
        If dtDate.HasValue Then
            Select Case SkipDaysOffType
                Case ProjectDates.enumSkipDaysOff.SkipFoward
                    Do While dtDate.IsWeekend Or dtDate.IsHoliday(FederalOnly)
                        dtDate = dtDate.Value.AddDays(1)
                    Loop
                Case ProjectDates.enumSkipDaysOff.SkipBackward
                    Do While dtDate.IsWeekend Or dtDate.IsHoliday(FederalOnly)
                        dtDate = dtDate.Value.AddDays(-1)
                    Loop
            End Select
            Return dtDate
        End If
        Return Nothing
    End Function

    <Extension()>
    Public Function Truncate(ByVal source As String, ByVal length As Integer) As String
        ' Nothing passes through unchanged. "abcdef" with length 3 gives "abc", and shorter
        ' strings are returned as they are.
        If Not source Is Nothing AndAlso source.Length > length Then
            source = source.Substring(0, length)
        End If
        Return source
    End Function

    <Extension()>
    Public Function ThrewException(ByVal a As Action) As Boolean
        ' The exception is discarded; only the fact that one occurred is reported, and any side
        ' effects of the action remain.
        Dim result As Boolean = False
        Try
            a.Invoke()
        Catch ex As Exception
            result = True
        End Try
        Return result
    End Function

    <Extension()>
    Public Function ThrewException(ByVal d As [Delegate]) As Boolean
        ' Passes Nothing as the argument array, which suits delegates that take no parameters.
        Return ThrewException(d, Nothing)
    End Function

    <Extension()>
    Public Function ThrewException(ByVal d As [Delegate], ByVal ParamArray args As Object()) As Boolean
        Dim result As Boolean = False
        Try
            ' DynamicInvoke wraps exceptions from the target in a TargetInvocationException, and
            ' mismatched arguments also throw. All of these count as True.
            d.DynamicInvoke(args)
        Catch ex As Exception
            result = True
        End Try
        Return result
    End Function

    <Extension()>
    Public Function GetContactExtID(ByVal id As Integer, ByVal ExtIDType As ExtIDType) As Guid
        ' An id of 0 returns Guid.Empty straight away, with no database access and no caching.
        If id = 0 Then Return Guid.Empty

        ' The three cases differ only in table, key column and cache; the identifier column is the
        ' same for all of them.
        Dim updateQry As New With {.field = "", .table = "", .where = ""}
        Dim cache As Dictionary(Of Integer, Guid)

        Select Case ExtIDType
            Case ExtIDType.Contact
                updateQry.field = "fldExternalIdentifier"
                updateQry.table = "tblContacts"
                updateQry.where = "fldContactID = @p1"
                cache = contactExtIDCache
            Case ExtIDType.Alternate
                updateQry.field = "fldExternalIdentifier"
                updateQry.table = "tblAltContacts"
                updateQry.where = "fldAltContactID = @p1"
                cache = alternateExtIDCache
            Case ExtIDType.Dependant
                updateQry.field = "fldExternalIdentifier"
                updateQry.table = "tblFamilyInfo"
                updateQry.where = "fldFamilyInfoID = @p1"
                cache = dependantExtIDCache
            Case Else
                ' do nothing.. 
        End Select

        If Not cache.ContainsKey(id) Then
            ' The database is queried only on a cache miss. With Guid.Empty as the fallback passed
            ' to nz, a missing value and an empty identifier take the same path below.
            Dim gExtID As Guid? = nz(ScalarConnection.DLookup(updateQry.field, updateQry.table, updateQry.where, New SqlParameter("@p1", id)), Guid.Empty)

            If Not gExtID.HasValue OrElse Not gExtID.HasValue OrElse gExtID.Value = Guid.Empty Then

                ' If no row has this id, Guid.Empty is returned without caching, so a later call
                ' made after the row exists tries again.
                If Not (Utility.DLookup("count(*)", updateQry.table, updateQry.where, New SqlParameter("@p1", id)) > 0) Then
                    Return Guid.Empty
                End If


                ' The row exists but has no identifier, so a new Guid is generated and written
                ' back before caching. Later calls and other readers of the table then see the
                ' same value.
                gExtID = Guid.NewGuid()
                ScalarConnection.RunSql(String.Format("UPDATE {0} SET {1} = @p2 WHERE {2}", updateQry.table, updateQry.field, updateQry.where),
                         New SqlParameter("@p2", gExtID.Value),
                         New SqlParameter("@p1", id))
            End If

            cache.Add(id, gExtID.Value)
        End If

        Return cache.Item(id)
    End Function

    <Extension>
    Public Iterator Function SplitList(Of T)(list As List(Of T), Optional stackSize As Integer = 30) As IEnumerable(Of List(Of T))
        ' Yields shallow-copied chunks of at most stackSize items. For example, 65 items with the
        ' default size give chunks of 30, 30 and 5; an empty list yields nothing.
        For i As Integer = 0 To list.Count - 1 Step stackSize
            Yield list.GetRange(i, Math.Min(stackSize, list.Count - i))
        Next
    End Function
End Module
