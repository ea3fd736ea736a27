' Stores per-user application settings as named values, either in a writable subkey of
' HKEY_CURRENT_USER or, when UseFakeReg is set, in an in-memory dictionary. ISettings hides which
' store is used, and the Settings property picks one on every access, so each read and write
' follows the current flag. Typed properties read through the RegValue overloads, which fall back
' to a default on missing, empty, unparsable or failing data, and write through Settings.SetValue
' directly. Only RegistryValue, GetRegistryValue and SetRegistryValue use the lock-guarded
' regCache. Several list, flag and window properties keep their own static copies or parse
' comma-separated text, and the extended properties default to their normal counterparts.
Imports Microsoft.Win32

Imports System.Drawing

<Reflection.Obfuscation(ApplyToMembers:=True, Exclude:=True, StripAfterObfuscation:=True, Feature:="renaming")>
Public Class RegistrySettings
    ''' <summary>
    ''' Untyped entry point to the cached path. The getter asks GetRegistryValue for an Object with
    ''' Nothing as the default. The setter hands the value to SetRegistryValue, which writes the
    ''' active store and then the cache. Once a name has been read or written here, later reads of
    ''' it come from regCache and not from the store.
    ''' </summary>
    Public Shared Property RegistryValue(ByVal valueName As String) As Object
        Get
            ' There is no typed default here, so the caller converts the returned Object and
            ' handles a missing value itself.
            Return GetRegistryValue(Of Object)(valueName, Nothing)
        End Get
        Set(ByVal value As Object)
            ' Setting through this property keeps cache and store in step. Setting the same name
            ' through a typed property below changes only the store, so a cached entry for that
            ' name keeps its old value.
            SetRegistryValue(valueName, value)
        End Set
    End Property

    ''' <summary>
    ''' Common contract for the two stores, so every property can call Settings without knowing
    ''' whether values go to the Windows registry or to memory. GetValue hands back the caller's
    ''' default when the name is absent, SetValue creates or overwrites, and DeleteValue removes a
    ''' name.
    ''' </summary>
    Private Interface ISettings
        Function GetValue(Of T)(ByVal valueName As String, Optional ByVal defaultValue As T = Nothing) As T
        Sub SetValue(ByVal valueName As String, ByVal newValue As Object)
        Sub DeleteValue(ByVal valueName As String)
    End Interface
    ''' <summary>
    ''' This is the in-memory store used when UseFakeReg is set. Values keep their runtime type
    ''' instead of being turned into text as the registry does. GetValue converts with CType, so a
    ''' read may ask for the stored value as text, as the typed getters do. Keys use the
    ''' dictionary's default case-sensitive comparison, while registry value names are
    ''' case-insensitive.
    ''' </summary>
    Private Class FakeReg
        Inherits Dictionary(Of String, Object)
        Implements ISettings

        ''' <summary>
        ''' A key that is present but holds Nothing is not treated as missing: CType(Nothing, T)
        ''' gives the zero value of T (False, 0 or Nothing), not defaultValue. Unlike
        ''' RealReg.GetValue there is no Try here, so a stored object that cannot be converted to T
        ''' raises to the caller. The RegValue overloads catch that; direct Settings.GetValue calls
        ''' do not.
        ''' </summary>
        Public Function GetValue(Of T)(ByVal valueName As String, Optional ByVal defaultValue As T = Nothing) As T Implements ISettings.GetValue
            If Me.ContainsKey(valueName) Then
                Return CType(Me.Item(valueName), T)
            Else
                Return defaultValue
            End If
        End Function

        ''' <summary>
        ''' Removing a name that was never stored does nothing here, whereas the registry store's
        ''' DeleteValue raises in that case, so code tested only against this store can behave
        ''' differently with the registry.
        ''' </summary>
        Public Sub DeleteValue(valueName As String) Implements ISettings.DeleteValue
            If Me.ContainsKey(valueName) Then
                Me.Remove(valueName)
            End If
        End Sub

        ''' <summary>
        ''' Adds or overwrites, keeping the object exactly as passed. A Boolean stays a Boolean
        ''' here, while the registry store turns it into the text True; the typed readers accept
        ''' both forms because they convert through CType or TryParse.
        ''' </summary>
        Public Sub SetValue(valueName As String, newValue As Object) Implements ISettings.SetValue
            If Not Me.ContainsKey(valueName) Then
                Me.Add(valueName, newValue)
            Else
                Me.Item(valueName) = newValue
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Registry-backed store. All instances share one open RegistryKey, so the subkey is created
    ''' and opened once per process and then reused for every read, write and delete.
    ''' </summary>
    Private Class RealReg
        Implements ISettings

        ''' <summary>
        ''' Stays Nothing until RegKey is first read, then holds the open handle for the rest of the
        ''' process; nothing in this class closes or resets it.
        ''' </summary>
        Private Shared _key As RegistryKey

        <Reflection.Obfuscation(Exclude:=True, StripAfterObfuscation:=True, Feature:="renaming")>
        <Reflection.Obfuscation(Exclude:=True, StripAfterObfuscation:=True, Feature:="controlflow")>
        <Reflection.Obfuscation(Exclude:=True, StripAfterObfuscation:=True, Feature:="stringencryption")>
        Private Shared ReadOnly Property RegKey() As RegistryKey
            Get
                ' Lazy set-up on first use. The parent key is ensured before the child so the
                ' writable open below finds the full path. CreateRegistryKey returns an open
                ' handle, which is closed at once because only the key's existence matters at this
                ' point.
                If (_key Is Nothing) Then
                    If (Not Utility.RegistryKeyExists("Software\Dormetro")) Then
                        RegistrySettings.CreateRegistryKey("Software\Dormetro").Close()
                    End If

                    If (Not Utility.RegistryKeyExists("Software\Dormetro\SecAttr")) Then
                        RegistrySettings.CreateRegistryKey("Software\Dormetro\SecAttr").Close()
                    End If

                    ' Opened with write access (the True argument) because SetValue and
                    ' DeleteValue use this same handle; a handle opened read-only would make every
                    ' write raise UnauthorizedAccessException.
                    _key = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Dormetro\SecAttr", True)
                End If
                Return _key
            End Get
        End Property

        ''' <summary>
        ''' RegistryKey.GetValue returns defaultValue itself when the name is absent. A present
        ''' value keeps its registry kind, a DWORD coming back as an Integer and a string value as a
        ''' String, and CType then converts it to T. Any failure, including a conversion CType
        ''' cannot make or a failure while opening RegKey, is swallowed and the default returned.
        ''' Example: a string value abc read with T = Integer fails to convert, so the caller's
        ''' default comes back.
        ''' </summary>
        Public Function GetValue(Of T)(ByVal valueName As String, Optional ByVal defaultValue As T = Nothing) As T Implements ISettings.GetValue
            Try
                Return CType(RegKey.GetValue(valueName, defaultValue), T)
            Catch ex As Exception
                Return defaultValue
            End Try
        End Function

        ''' <summary>
        ''' RegistryKey.DeleteValue with a single argument raises ArgumentException when the name
        ''' does not exist. The callers in this class delete only after reading a nonzero value for
        ''' that name, and a missing value reads as their default 0.
        ''' </summary>
        Public Sub DeleteValue(valueName As String) Implements ISettings.DeleteValue
            RegKey.DeleteValue(valueName)
        End Sub

        ''' <summary>
        ''' RegistryKey.SetValue infers the registry kind from the object. An Integer is written as
        ''' a DWORD, a String as text, and anything else, such as a Boolean, Double or DateTime, as
        ''' the text from its ToString. So True is stored as the text True, and 0.5 as its
        ''' current-culture text; the RegValue overloads parse such text back.
        ''' </summary>
        Public Sub SetValue(valueName As String, newValue As Object) Implements ISettings.SetValue
            RegKey.SetValue(valueName, newValue)
        End Sub
    End Class

    ''' <summary>
    ''' Chooses the store on every access from UseFakeReg and creates each store the first time it
    ''' is needed. Both instances are kept once created, so switching the flag back and forth
    ''' switches stores without copying values, and values written to one store are not visible in
    ''' the other.
    ''' </summary>
    Private Shared ReadOnly Property Settings() As ISettings
        Get
            If UseFakeReg Then
                If FakeRegistry Is Nothing Then
                    FakeRegistry = New FakeReg
                End If
                Return FakeRegistry
            End If
            If RealRegistry Is Nothing Then
                RealRegistry = New RealReg
            End If
            Return RealRegistry
        End Get
    End Property
    ''' <summary>
    ''' Read by Settings on each call. Flipping it at run time redirects later reads and writes but
    ''' leaves regCache and the static copies held by some properties as they were.
    ''' </summary>
    Public Shared UseFakeReg As Boolean

    ''' <summary>
    ''' Each field is filled on first use by Settings and then reused. Both are typed as ISettings
    ''' so Settings can return either one.
    ''' </summary>
    Private Shared RealRegistry As ISettings
    Private Shared FakeRegistry As ISettings

    ''' <summary>
    ''' Name-to-value cache used only by GetRegistryValue and SetRegistryValue. It is keyed by name
    ''' alone, not by store, and nothing in this class clears it, so an entry outlives a change of
    ''' UseFakeReg and does not see writes made through the typed properties.
    ''' </summary>
    Private Shared regCache As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Guards regCache so that a check-then-add in GetRegistryValue and a store-then-cache in
    ''' SetRegistryValue do not interleave between threads. The typed properties do not take this
    ''' lock.
    ''' </summary>
    Private Shared cacheLock As New Object

    ''' <summary>
    ''' General read path for any T. String properties and explicitly typed calls such as
    ''' RegValue(Of DateTime) use it, and so does GetRegistryValue. The store is asked with the same
    ''' default, so a missing name yields defaultValue, and a store exception leaves the default in
    ''' val.
    ''' </summary>
    Private Shared Function RegValue(Of T)(ByVal valueName As String, ByVal defaultValue As T) As T
        Dim val As T = defaultValue
        Try
            'this approach is also friendly towards upgrading versions, since it
            'handles the case where new values are added after the initial install
            'so the registry won't have them -- in that case we just assume the default
            Dim r As T = Settings.GetValue(valueName, defaultValue)
            ' Keeps the default when the store returns Nothing. For a value type such as Integer
            ' or Boolean the test cannot fail, because the value is never Nothing, so the store's
            ' result is always taken.
            If r IsNot Nothing Then
                val = r
            End If
        Catch ex As Exception
            val = defaultValue
        End Try

        ' val now holds the stored value or the default; it passes through Utility.nz with the
        ' default and is cast back to T. Example: with no SQLServer value stored, the store
        ' returns the default LocalHost and the property gets LocalHost.
        Return CType(Utility.nz(val, defaultValue), T)
    End Function

    Private Shared Function RegValue(ByVal valueName As String, ByVal defaultValue As DateTime) As DateTime
        'same as T returning function, except that here we're handling nullables
        Dim val As DateTime = defaultValue
        Try
            ' Read as text because the registry store keeps dates as the ToString text SetValue
            ' wrote. The default's own text is passed as the store default, so a missing name also
            ' goes through TryParse. For InvoiceNowDate, whose default is DateTime.Now, a missing
            ' value therefore returns the current time with any fraction of a second dropped by
            ' the text round trip.
            Dim data As String = Settings.GetValue(Of String)(valueName, defaultValue.ToString)
            ' The IsNullOrEmpty check returns the default before any parse is tried.
            If data.IsNullOrEmpty Then Return defaultValue
            Dim temp As DateTime
            ' TryParse uses the current culture, matching the culture ToString used when the text
            ' was written. Text that does not parse gives the default instead of raising.
            If Not DateTime.TryParse(data, temp) Then
                Return defaultValue
            Else
                Return temp
            End If
        Catch ex As Exception
            val = defaultValue
        End Try

        ' Reached only when the store call raised, because every other path returns inside the
        ' Try; val then holds the default.
        Return Utility.nz(New Nullable(Of DateTime)(val), defaultValue)
    End Function

    ''' <summary>
    ''' Boolean values are written by the registry store as the text True or False, and the
    ''' in-memory store's Boolean converts to the same text through CType, so reading as String and
    ''' using Boolean.TryParse handles both stores. Boolean.TryParse accepts only those two words,
    ''' ignoring case and surrounding spaces, so text such as 1 or yes gives the default.
    ''' </summary>
    Private Shared Function RegValue(ByVal valueName As String, ByVal defaultValue As Boolean) As Boolean
        Dim val As Boolean = defaultValue
        Try
            ' Example: ReminderCalls with nothing stored passes the text True as the store
            ' default, it parses back, and the property returns True. With False stored the parse
            ' gives False.
            Dim data As String = Settings.GetValue(Of String)(valueName, defaultValue.ToString)
            If data.IsNullOrEmpty Then Return defaultValue
            Dim temp As Boolean
            If Not Boolean.TryParse(data, temp) Then
                Return defaultValue
            Else
                Return temp
            End If
        Catch ex As Exception
            val = defaultValue
        End Try

        ' Reached only after a store exception, as in the DateTime overload.
        Return CType(Utility.nz(val, defaultValue), Boolean)
    End Function

    ''' <summary>
    ''' Integers written through SetValue land as DWORDs, so this overload asks the store for an
    ''' Integer; the default's text is converted back to Integer to fit that call. The Integer
    ''' result is then held as text in data and parsed again. A stored DWORD 60000 comes back as
    ''' 60000, and a stored text value that CType cannot make an Integer makes the registry store
    ''' return the default.
    ''' </summary>
    Private Shared Function RegValue(ByVal valueName As String, ByVal defaultValue As Integer) As Integer
        Dim val As Integer = defaultValue
        Try
            Dim data As String = Settings.GetValue(Of Integer)(valueName, defaultValue.ToString)
            If data.IsNullOrEmpty Then Return defaultValue
            Dim temp As Integer
            ' The text came from an Integer, so the parse normally succeeds; the default branch
            ' covers any text that does not.
            If Not Integer.TryParse(data, temp) Then
                Return defaultValue
            Else
                Return temp
            End If
        Catch ex As Exception
            val = defaultValue
        End Try

        Return CType(Utility.nz(val, defaultValue), Integer)
    End Function

    ''' <summary>
    ''' Doubles are written as text by the registry store, so this overload reads text and parses it
    ''' with Double.TryParse in the current culture. Example: LeftMarginContact with nothing stored
    ''' sends the text of 0.5 as the store default and parses it back to 0.5. Text written under a
    ''' culture with a different decimal separator may not parse back to the same number.
    ''' </summary>
    Private Shared Function RegValue(ByVal valueName As String, ByVal defaultValue As Double) As Double
        Dim val As Double = defaultValue
        Try
            Dim data As String = Settings.GetValue(Of String)(valueName, defaultValue.ToString)
            If data.IsNullOrEmpty Then Return defaultValue
            Dim temp As Double
            ' An unparsable value, such as text left by an older format, returns the default
            ' rather than raising.
            If Not Double.TryParse(data, temp) Then
                Return defaultValue
            Else
                Return temp
            End If
        Catch ex As Exception
            val = defaultValue
        End Try

        Return CType(Utility.nz(val, defaultValue), Double)
    End Function

    ''' <summary>
    ''' Cached typed read. Under cacheLock, a name already in regCache returns the cached object
    ''' through Utility.nz and CType without touching the store. Otherwise the generic RegValue
    ''' reads the store and the result is added to the cache. The explicit (Of T) means even
    ''' Boolean, Integer and DateTime reads here use CType, not the TryParse overloads. Because the
    ''' cache is keyed only by name, the first call decides what is cached: reading a missing X as
    ''' Integer with default 5 caches 5, and a later call with default 9 still gets 5.
    ''' </summary>
    Public Shared Function GetRegistryValue(Of T)(ByVal valueName As String, ByVal defaultValue As T) As T
        Dim val As T = defaultValue
        SyncLock cacheLock
            If regCache.ContainsKey(valueName) Then
                ' Returning inside SyncLock still releases the lock.
                Return CType(Utility.nz(regCache(valueName), defaultValue), T)
            Else
                val = RegValue(Of T)(valueName, defaultValue)
                ' The ContainsKey check and this Add run under the same lock, and SetRegistryValue
                ' also writes regCache under that lock, so Add does not meet a key added in
                ' between.
                regCache.Add(valueName, val)
            End If
        End SyncLock
        Return val
    End Function

    ''' <summary>
    ''' Writes the active store first and updates the cache only after that succeeds, so a store
    ''' exception leaves the cache unchanged. The value is cached as the object passed in, not as it
    ''' would read back. A Boolean written here is cached as a Boolean even though the registry
    ''' store holds the text True.
    ''' </summary>
    Public Shared Sub SetRegistryValue(Of T)(ByVal valueName As String, ByVal value As T)
        SyncLock cacheLock
            Settings.SetValue(valueName, value)
            If regCache.ContainsKey(valueName) Then
                regCache(valueName) = value
            Else
                regCache.Add(valueName, value)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Pattern for the typed properties that follow. The getter reads the store through the
    ''' RegValue overload chosen by the type of the default literal: False picks the Boolean one, 0
    ''' the Integer one, 0.5 the Double one, and a String literal the generic one. The setter writes
    ''' straight to the store. Neither side touches regCache or cacheLock.
    ''' </summary>
    Public Shared Property RefreshActivityListOnNavigate() As Boolean
        Get
            Return RegValue("RefreshActivityListOnNavigate", False)
        End Get
        Set(ByVal value As Boolean)
            Settings.SetValue("RefreshActivityListOnNavigate", value)
        End Set
    End Property
    Public Shared Property RefreshActivityListOnTimer() As Boolean
        Get
            Return RegValue("RefreshActivityListOnTimer", False)
        End Get
        Set(ByVal value As Boolean)
            Settings.SetValue("RefreshActivityListOnTimer", value)
        End Set
    End Property
    ''' <summary>
    ''' The default 60000 milliseconds is one minute. The Integer overload means a stored value that
    ''' does not parse as Integer also gives that minute.
    ''' </summary>
    Public Shared Property RefreshActivityListOnTimerIntervalMs() As Integer
        Get
            Return RegValue("RefreshActivityListOnTimerIntervalMs", 60000)
        End Get
        Set(ByVal value As Integer)
            Settings.SetValue("RefreshActivityListOnTimerIntervalMs", value)
        End Set
    End Property

    ''' <summary>
    ''' Zero is returned when no ID is stored; CurrentContactID and DefaultStartupTab below read the
    ''' same way with the Integer overload.
    ''' </summary>
    Public Shared Property EmployeeID() As Integer
        Get
            Return RegValue("EmployeeID", 0)
        End Get
        Set(ByVal value As Integer)
            Settings.SetValue("EmployeeID", value)
        End Set
    End Property

    Public Shared Property DefaultStartupTab() As Integer
        Get
            Return RegValue("DefaultStartupTab", 0)
        End Get
        Set(ByVal value As Integer)
            Settings.SetValue("DefaultStartupTab", value)
        End Set
    End Property

    Public Shared Property CurrentContactID() As Integer
        Get
            Return RegValue("CurrentContactID", 0)
        End Get
        Set(ByVal value As Integer)
            Settings.SetValue("CurrentContactID", value)
        End Set
    End Property

    ''' <summary>
    ''' The store key is DropFolder, not the property name, so renaming the property keeps existing
    ''' values but changing the string would leave them behind.
    ''' </summary>
    Public Shared Property DropFolderPath() As String
        Get
            Return RegValue(Of String)("DropFolder", "")
        End Get
        Set(ByVal value As String)
            Settings.SetValue("DropFolder", value)
        End Set
    End Property

    Public Shared Property ProjectDetailViewOverride() As Boolean
        Get
            Return RegValue("ProjectDetailViewOverride", False)
        End Get
        Set(ByVal value As Boolean)
            Settings.SetValue("ProjectDetailViewOverride", value)
        End Set
    End Property

    ''' <summary>
    ''' Static copy of the parsed list; once filled it is returned on each get without rereading the
    ''' store.
    ''' </summary>
    Private Shared _CalEmployees As List(Of Integer)
    ''' <summary>
    ''' The getter parses the stored delimited text once and keeps the list; the setter replaces the
    ''' kept list and writes its delimited text. Callers receive the kept instance itself, so adding
    ''' to the returned list changes what later gets return but is not stored until the setter is
    ''' called with it.
    ''' </summary>
    Public Shared Property CalendarEmployees() As List(Of Integer)
        Get
            If (_CalEmployees Is Nothing) Then
                ' Reads the raw text straight from the store, not through RegValue; a missing
                ' value hands the empty default to GetIntListFromDelimitedString.
                _CalEmployees = Utility.GetIntListFromDelimitedString(Settings.GetValue(Of String)("CalendarEmployees", ""))
            End If
            Return _CalEmployees
        End Get
        Set(ByVal Value As List(Of Integer))
            ' The list is kept before the store write, so if that write raises, later gets in this
            ' process still see the new list.
            _CalEmployees = Value
            Settings.SetValue("CalendarEmployees", Utility.GetDelimitedStringFromIntList(_CalEmployees))
        End Set
    End Property

    ''' <summary>
    ''' Read as text with default 7 and converted with CInt, while the setter writes an Integer.
    ''' Under the registry store the DWORD is converted by CType into its digits, so a stored 14
    ''' reads as the text 14 and CInt gives 14. Text that CInt cannot convert raises here, outside
    ''' RegValue's Try.
    ''' </summary>
    Public Shared Property CalendarSelectedDayCount() As Integer
        Get
            Return CInt(RegValue(Of String)("CalendarSelectedDayCount", "7"))
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("CalendarSelectedDayCount", Value)
        End Set
    End Property

    Public Shared Property CalendarDisplayCount() As Integer
        Get
            ' Zero is the count used until one is saved.
            Return RegValue("CalendarDisplayCount", 0)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("CalendarDisplayCount", Value)
        End Set
    End Property

    Public Shared Property InstallPath() As String
        Get
            Return RegValue(Of String)("InstallPath", "")
        End Get
        Set(ByVal value As String)
            Settings.SetValue("InstallPath", value)
        End Set
    End Property

    Public Shared Property LoginName() As String
        Get
            Return RegValue(Of String)("LoginName", "")
        End Get
        Set(ByVal value As String)
            Settings.SetValue("LoginName", value)
        End Set
    End Property

    Public Shared Property Database() As String
        Get
            ' Connection settings from here to SQLPass read text through the generic RegValue with
            ' a fixed default, which a missing value yields.
            Return RegValue(Of String)("Database", "PelriNorPro")
        End Get
        Set(ByVal value As String)
            Settings.SetValue("Database", value)
        End Set
    End Property

    Public Shared Property SQLServer() As String
        Get
            Return RegValue(Of String)("SQLServer", "LocalHost")
        End Get
        Set(ByVal value As String)
            Settings.SetValue("SQLServer", value)
        End Set
    End Property

    ''' <summary>
    ''' String.Empty means no failover text has been stored.
    ''' </summary>
    Public Shared Property SqlFailover() As String
        Get
            Return RegValue(Of String)("SqlFailover", String.Empty)
        End Get
        Set(ByVal value As String)
            Settings.SetValue("SqlFailover", value)
        End Set
    End Property

    Public Shared Property Instance() As String
        Get
            Return RegValue(Of String)("Instance", "DormetroSystems")
        End Get
        Set(ByVal value As String)
            Settings.SetValue("Instance", value)
        End Set
    End Property

    Public Shared Property SQLUser() As String
        Get
            Return RegValue(Of String)("SQLUser", "sa")
        End Get
        Set(ByVal value As String)
            Settings.SetValue("SQLUser", value)
        End Set
    End Property

    Public Shared Property SQLPass() As String
        Get
            Return RegValue(Of String)("SQLPass", "SQL_PASSWORD_PLACEHOLDER")
        End Get
        Set(ByVal value As String)
            Settings.SetValue("SQLPass", value)
        End Set
    End Property

    ''' <summary>
    ''' Default True: with nothing stored the flag reads as on, and only a stored value that parses
    ''' as False turns it off; unparsable text also reads as True.
    ''' </summary>
    Public Shared Property EnableMARS() As Boolean
        Get
            Return RegValue("EnableMARS", True)
        End Get
        Set(ByVal value As Boolean)
            Settings.SetValue("EnableMARS", value)
        End Set
    End Property

    Public Shared Property EnableASYNC() As Boolean
        Get
            Return RegValue("EnableASYNC", True)
        End Get
        Set(ByVal value As Boolean)
            Settings.SetValue("EnableASYNC", value)
        End Set
    End Property

    ''' <summary>
    ''' 4096 is returned when nothing is stored or the stored value does not parse as Integer.
    ''' </summary>
    Public Shared Property SqlPacketOverride() As Integer
        Get
            Return RegValue("SqlPacketOverride", 4096)
        End Get
        Set(ByVal value As Integer)
            Settings.SetValue("SqlPacketOverride", value)
        End Set
    End Property

    ''' <summary>
    ''' Read-only, with no setter in this class. The Integer overload's result widens to Long, and a
    ''' stored number that CType cannot fit into an Integer reads as the default 0.
    ''' </summary>
    Public Shared ReadOnly Property tid() As Long
        Get
            Return RegValue("tid", 0)
        End Get
    End Property

    Public Shared Property CalendarInterval() As Integer
        Get
            Return RegValue("CalendarInterval", 1)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("CalendarInterval", Value)
        End Set
    End Property

    Public Shared Property OverrideDNSWithIP() As Boolean
        Get
            Return RegValue("OverrideDNSWithIP", False)
        End Get
        Set(ByVal value As Boolean)
            Settings.SetValue("OverrideDNSWithIP", value)
        End Set
    End Property

    Private Shared _acctMgrs As List(Of Integer)
    ''' <summary>
    ''' Same caching scheme as CalendarEmployees: parsed once, the kept instance returned, and the
    ''' setter replacing it and writing delimited text.
    ''' </summary>
    Public Shared Property ContactAccountManagerFilter() As List(Of Integer)
        Get
            If (_acctMgrs Is Nothing) Then
                _acctMgrs = Utility.GetIntListFromDelimitedString(Settings.GetValue(Of String)("ContactAccountManagerFilter", ""))
            End If
            Return _acctMgrs
        End Get
        Set(ByVal Value As List(Of Integer))
            _acctMgrs = Value
            Settings.SetValue("ContactAccountManagerFilter", Utility.GetDelimitedStringFromIntList(_acctMgrs))
        End Set
    End Property

    Public Shared Property SortByAccountNumber() As Boolean
        Get
            ' The display and reminder flags from here on read with the Boolean overload, each
            ' with its own default when nothing is stored.
            Return RegValue("SortByAccountNumber", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("SortByAccountNumber", Value)
        End Set
    End Property

    Public Shared Property ShowAccountNumber() As Boolean
        Get
            Return RegValue("ShowAccountNumber", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ShowAccountNumber", Value)
        End Set
    End Property

    Public Shared Property ReminderCalls() As Boolean
        Get
            Return RegValue("ReminderCalls", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ReminderCalls", Value)
        End Set
    End Property

    Public Shared Property ReminderToDos() As Boolean
        Get
            Return RegValue("ReminderToDos", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ReminderToDos", Value)
        End Set
    End Property

    Public Shared Property ReminderSchedule() As Boolean
        Get
            Return RegValue("ReminderSchedule", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ReminderSchedule", Value)
        End Set
    End Property

    Public Shared Property ReminderDeadlines() As Boolean
        Get
            Return RegValue("ReminderDeadlines", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ReminderDeadlines", Value)
        End Set
    End Property

    Public Shared Property ReminderStatuses() As Boolean
        Get
            Return RegValue("ReminderStatuses", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ReminderStatuses", Value)
        End Set
    End Property

    Public Shared Property ReminderReviews() As Boolean
        Get
            Return RegValue("ReminderReviews", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ReminderReviews", Value)
        End Set
    End Property

    Public Shared Property ReminderAlerts() As Boolean
        Get
            Return RegValue("ReminderAlerts", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ReminderAlerts", Value)
        End Set
    End Property

    Public Shared Property AllowContactQuickAdd() As Boolean
        Get
            Return RegValue("AllowContactQuickAdd", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("AllowContactQuickAdd", Value)
        End Set
    End Property

    Public Shared Property RunMaximized() As Boolean
        Get
            Return RegValue("RunMaximized", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("RunMaximized", Value)
        End Set
    End Property

    Public Shared Property QbImportFromDate() As DateTime
        Get
            ' The explicit (Of DateTime) selects the generic RegValue, not the DateTime overload,
            ' so the stored text is converted with CType instead of DateTime.TryParse. The
            ' default, the first day of the current year, is built anew on each read.
            Return RegValue(Of DateTime)("QbImportFromDate", New DateTime(DateTime.Now.Year, 1, 1))
        End Get
        Set(ByVal Value As DateTime)
            Settings.SetValue("QbImportFromDate", Value)
        End Set
    End Property

    Public Shared Property QbImportToDate() As DateTime
        Get
            ' The default is today's date at midnight, recomputed on each read, so an unset value
            ' moves forward day by day.
            Return RegValue(Of DateTime)("QbImportToDate", DateTime.Now.Date)
        End Get
        Set(ByVal Value As DateTime)
            Settings.SetValue("QbImportToDate", Value)
        End Set
    End Property

    Public Shared Property QbImportInvoiceFromDate() As DateTime
        Get
            Return RegValue(Of DateTime)("QbImportInvoiceFromDate", New DateTime(DateTime.Now.Year, 1, 1))
        End Get
        Set(ByVal Value As DateTime)
            Settings.SetValue("QbImportInvoiceFromDate", Value)
        End Set
    End Property

    Public Shared Property QbImportInvoiceToDate() As DateTime
        Get
            Return RegValue(Of DateTime)("QbImportInvoiceToDate", DateTime.Now.Date)
        End Get
        Set(ByVal Value As DateTime)
            Settings.SetValue("QbImportInvoiceToDate", Value)
        End Set
    End Property

    ''' <summary>
    ''' Last value read from the store, returned unchanged between refreshes.
    ''' </summary>
    Private Shared _MonthlyCalendarDisplaySubject As Boolean = False
    ''' <summary>
    ''' Time of the last store read for the 20-second check below; it starts at Utility.NullDate.
    ''' </summary>
    Private Shared _MonthlyCalendarDisplaySubjectChecked As DateTime = Utility.NullDate
    Public Shared Property MonthlyCalendarDisplaySubject() As Boolean
        Get
            ' Refreshes from the store only when the last check is more than 20 seconds old;
            ' otherwise the remembered value is returned. The setter writes the store without
            ' touching these fields, so a change made through it can take up to 20 seconds to
            ' reach this getter.
            If _MonthlyCalendarDisplaySubjectChecked < DateTime.Now.AddSeconds(-20) Then
                _MonthlyCalendarDisplaySubject = Settings.GetValue(Of Boolean)("MonthlyCalendarDisplaySubject", False)
                _MonthlyCalendarDisplaySubjectChecked = DateTime.Now
            End If
            Return _MonthlyCalendarDisplaySubject
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("MonthlyCalendarDisplaySubject", Value)
        End Set
    End Property

    Public Shared Property AutoUpdate() As Integer
        Get
            ' Bypasses RegValue and reads an Integer straight from the store, so no TryParse step
            ' or outer Try applies. The registry store still returns 0 for a missing or
            ' unconvertible value through its own Try.
            Return Settings.GetValue(Of Integer)("AutoUpdate", 0)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("AutoUpdate", Value)
        End Set
    End Property

    Public Shared Property LoadAimiOnStart() As Boolean
        Get
            Return RegValue("LoadAimiOnStart", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("LoadAimiOnStart", Value)
        End Set
    End Property

    Public Shared Property TS_Insert_Long_WC() As Boolean
        Get
            Return RegValue("TS_Insert_Long_WC", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("TS_Insert_Long_WC", Value)
        End Set
    End Property

    Public Shared Property UseAutoText() As Boolean
        Get
            Return RegValue("UseAutoText", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("UseAutoText", Value)
        End Set
    End Property


    Public Shared Property ShowPopupBalloons() As Boolean
        Get
            Return RegValue("ShowPopupBalloons", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ShowPopupBalloons", Value)
        End Set
    End Property

    Public Shared Property LastLoginName() As String
        Get
            ' Shares the LoginName value with the LoginName property, so writing either property
            ' changes what both return.
            Return RegValue(Of String)("LoginName", "")
        End Get
        Set(ByVal Value As String)
            Settings.SetValue("LoginName", Value)
        End Set
    End Property

    Public Shared Property ContactSearchPhoneNumbers() As Boolean
        Get
            Return RegValue("ContactSearchPhoneNumbers", True)
        End Get
        Set(ByVal value As Boolean)
            Settings.SetValue("ContactSearchPhoneNumbers", value)
        End Set
    End Property

    Public Shared Property ContactSearchEmailAddresses() As Boolean
        Get
            Return RegValue("ContactSearchEmailAddresses", True)
        End Get
        Set(ByVal value As Boolean)
            Settings.SetValue("ContactSearchEmailAddresses", value)
        End Set
    End Property

    Public Shared Property ContactSearchAccountNumbers() As Boolean
        Get
            Return RegValue("ContactSearchAccountNumbers", True)
        End Get
        Set(ByVal value As Boolean)
            Settings.SetValue("ContactSearchAccountNumbers", value)
        End Set
    End Property

    'NOTE: remember that defaults are not settable here -- these values
    'determine whether code is run or not, changing the default value does
    'nothing unless code is put in to check for null registry entries!
    Public Shared Property InsertCallAction() As Boolean
        Get
            Return RegValue("InsertCallAction", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("InsertCallAction", Value)
        End Set
    End Property

    Public Shared Property LazyLoadCombos() As Boolean
        Get
            Return RegValue("LazyLoadCombos", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("LazyLoadCombos", Value)
        End Set
    End Property

    Public Shared Property TextToSpeechRate() As Integer
        Get
            ' Stored under TTSRate rather than the property name; zero when absent.
            Return RegValue("TTSRate", 0)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("TTSRate", Value)
        End Set
    End Property

    Public Shared Property DefaultNotesView() As Integer
        Get
            ' The default view numbers below come back as 0 or 1 when nothing is stored, read with
            ' the Integer overload.
            Return RegValue("DefaultNotesView", 0)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("DefaultNotesView", Value)
        End Set
    End Property

    Public Shared Property DefaultCallsView() As Integer
        Get
            Return RegValue("DefaultCallsView", 0)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("DefaultCallsView", Value)
        End Set
    End Property

    Public Shared Property DefaultToDoView() As Integer
        Get
            Return RegValue("DefaultToDoView", 0)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("DefaultToDoView", Value)
        End Set
    End Property

    Public Shared Property DefaultProjectView() As Integer
        Get
            Return RegValue("DefaultProjectView", 1)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("DefaultProjectView", Value)
        End Set
    End Property

    Public Shared Property DefaultScheduleView() As Integer
        Get
            Return RegValue("DefaultScheduleView", 0)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("DefaultScheduleView", Value)
        End Set
    End Property

    Public Shared Property DefaultTimeSheetView() As Integer
        Get
            Return RegValue("DefaultTimeSheetView", 0)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("DefaultTimeSheetView", Value)
        End Set
    End Property

    Public Shared Property DefaultAltContactView() As Integer
        Get
            Return RegValue("DefaultAltContactView", 1)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("DefaultAltContactView", Value)
        End Set
    End Property

    Public Shared Property DefaultDepView() As Integer
        Get
            Return RegValue("DefaultDepView", 1)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("DefaultDepView", Value)
        End Set
    End Property

    Public Shared Property DefaultScheduleViewType() As Integer
        Get
            Return RegValue("DefaultScheduleViewType", 0)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("DefaultScheduleViewType", Value)
        End Set
    End Property

    Public Shared Property CallsHideCompleted() As Boolean
        Get
            Return RegValue("CallsHideCompleted", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("CallsHideCompleted", Value)
        End Set
    End Property

    Public Shared Property NotesHideCompleted() As Boolean
        Get
            Return RegValue("NotesHideCompleted", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("NotesHideCompleted", Value)
        End Set
    End Property

    Public Shared Property ToDosHideCompleted() As Boolean
        Get
            Return RegValue("ToDosHideCompleted", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ToDosHideCompleted", Value)
        End Set
    End Property

    Public Shared Property ScheduleHideCompleted() As Boolean
        Get
            Return RegValue("ScheduleHideCompleted", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ScheduleHideCompleted", Value)
        End Set
    End Property

    Public Shared Property ProjectHideCompleted() As Boolean
        Get
            ' The value name is ProjectsHideCompleted, unlike the property name;
            ' extendedProjectHideCompleted uses this property as its default.
            Return RegValue("ProjectsHideCompleted", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ProjectsHideCompleted", Value)
        End Set
    End Property

    Public Shared Property ALShowAlerts() As Boolean
        Get
            ' The flags with the AL prefix all read with the Boolean overload and default to
            ' False.
            Return RegValue("ALShowAlerts", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ALShowAlerts", Value)
        End Set
    End Property

    Public Shared Property ALShowAssignments() As Boolean
        Get
            Return RegValue("ALShowAssignments", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ALShowAssignments", Value)
        End Set
    End Property

    Public Shared Property ALShowCalls() As Boolean
        Get
            Return RegValue("ALShowCalls", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ALShowCalls", Value)
        End Set
    End Property

    Public Shared Property ALShowDocuments() As Boolean
        Get
            Return RegValue("ALShowDocuments", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ALShowDocuments", Value)
        End Set
    End Property

    Public Shared Property ALShowEmail() As Boolean
        Get
            Return RegValue("ALShowEmail", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ALShowEmail", Value)
        End Set
    End Property

    Public Shared Property ALShowProjects() As Boolean
        Get
            Return RegValue("ALShowProjects", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ALShowProjects", Value)
        End Set
    End Property

    Public Shared Property ALShowSchedule() As Boolean
        Get
            Return RegValue("ALShowSchedule", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ALShowSchedule", Value)
        End Set
    End Property

    Public Shared Property ALShowToDos() As Boolean
        Get
            Return RegValue("ALShowToDos", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ALShowToDos", Value)
        End Set
    End Property

    Public Shared Property ALDock() As Boolean
        Get
            Return RegValue("ALDock", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ALDock", Value)
        End Set
    End Property

    Public Shared Property ALActiveTab() As String
        Get
            Return RegValue(Of String)("ALActiveTab", String.Empty)
        End Get
        Set(ByVal Value As String)
            Settings.SetValue("ALActiveTab", Value)
        End Set
    End Property

    ''' <summary>
    ''' Point stored as the text X,Y, written by the setter below with String.Format. Empty text is
    ''' replaced by 0,0 before anything else.
    ''' </summary>
    Public Shared Property ALLocation() As Point
        Get
            Dim strLoc As String
            strLoc = Settings.GetValue(Of String)("ALLocation", "0,0")
            'protect against badly formatted registry entries
            If String.IsNullOrEmpty(strLoc) Then
                strLoc = "0,0"
            End If

            ' Text that does not split into exactly two parts is reset, e.g. 12,34,56 or 15 both
            ' become 0,0.
            If strLoc.Split(Chr(44)).Count <> 2 Then strLoc = "0,0"

            Dim arr() As String = strLoc.Split(CChar(","))
            ' The parts are parsed with Integer.Parse, so text such as 10,x passes the count check
            ' and raises FormatException to the caller. A negative pair such as -5,20 gives
            ' Point(-5, 20).
            Return New Point(Integer.Parse(arr(0)), Integer.Parse(arr(1)))
        End Get
        Set(ByVal Value As Point)
            Dim strLoc As String
            ' Stored as text under either store, so reading it back always goes through the split
            ' and parse above.
            strLoc = String.Format("{0},{1}", Value.X, Value.Y)
            Settings.SetValue("ALLocation", strLoc)
        End Set
    End Property

    ''' <summary>
    ''' Same text scheme as ALLocation with a default of 800,200, which also replaces empty or
    ''' wrongly shaped text; for example 1024,768 reads as a Size of 1024 by 768.
    ''' </summary>
    Public Shared Property ALSize() As Size
        Get
            Dim strSize As String
            strSize = Settings.GetValue(Of String)("ALSize", "800,200")
            'protect against badly formatted registry entries
            If String.IsNullOrEmpty(strSize) Then
                strSize = "800,200"
            End If

            If strSize.Split(Chr(44)).Count <> 2 Then strSize = "800,200"

            Dim arr() As String = strSize.Split(CChar(","))
            Return New Size(Integer.Parse(arr(0)), Integer.Parse(arr(1)))
        End Get
        Set(ByVal Value As Size)
            Dim strSize As String
            strSize = String.Format("{0},{1}", Value.Width, Value.Height)
            Settings.SetValue("ALSize", strSize)
        End Set
    End Property

    Public Shared Property ShowEventsOnCalendar() As Boolean
        Get
            Return RegValue("ShowEventsOnCalendar", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ShowEventsOnCalendar", Value)
        End Set
    End Property

    Public Shared Property ShowEventsAsAllDay() As Boolean
        Get
            Return RegValue("ShowEventsAsAllDay", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ShowEventsAsAllDay", Value)
        End Set
    End Property

    ''' <summary>
    ''' Same X,Y parsing and reset rules as ALLocation, under the ScreenLocation value name.
    ''' </summary>
    Public Shared Property ScreenLocation() As Point
        Get
            Dim strLoc As String
            strLoc = Settings.GetValue(Of String)("ScreenLocation", "0,0")
            'protect against badly formatted registry entries
            If String.IsNullOrEmpty(strLoc) Then
                strLoc = "0,0"
            End If

            If strLoc.Split(Chr(44)).Count <> 2 Then strLoc = "0,0"

            Dim arr() As String = strLoc.Split(CChar(","))
            Return New Point(Integer.Parse(arr(0)), Integer.Parse(arr(1)))
        End Get
        Set(ByVal Value As Point)
            Dim strLoc As String
            strLoc = String.Format("{0},{1}", Value.X, Value.Y)
            Settings.SetValue("ScreenLocation", strLoc)
        End Set
    End Property

    ''' <summary>
    ''' Same W,H scheme as ALSize, with 800,200 as the default and the replacement for bad shapes.
    ''' </summary>
    Public Shared Property ScreenSize() As Size
        Get
            Dim strSize As String
            strSize = Settings.GetValue(Of String)("ScreenSize", "800,200")
            'protect against badly formatted registry entries
            If String.IsNullOrEmpty(strSize) Then
                strSize = "800,200"
            End If

            If strSize.Split(Chr(44)).Count <> 2 Then strSize = "800,200"

            Dim arr() As String = strSize.Split(CChar(","))
            Return New Size(Integer.Parse(arr(0)), Integer.Parse(arr(1)))
        End Get
        Set(ByVal Value As Size)
            Dim strSize As String
            strSize = String.Format("{0},{1}", Value.Width, Value.Height)
            Settings.SetValue("ScreenSize", strSize)
        End Set
    End Property

    Public Shared Property ScreenToDisplayOn() As String
        Get
            ' With nothing stored, the default is the device name of the primary screen at the
            ' time of the read, so it follows display changes until a value is saved.
            Return RegValue(Of String)("ScreenToDisplayOn", System.Windows.Forms.Screen.PrimaryScreen.DeviceName)
        End Get
        Set(ByVal Value As String)
            Settings.SetValue("ScreenToDisplayOn", Value)
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the numeric value; Default is what the getter falls back to when nothing
    ''' is stored.
    ''' </summary>
    Public Enum OverriddenBalloonState
        OverrideOn = 1
        OverrideOff = 2
        [Default] = 3870
    End Enum

    Public Shared Property OverrideBalloonState() As OverriddenBalloonState
        Get
            ' Read through the generic RegValue as an Integer and cast to the enum. The cast does
            ' not check the number, so a stored 5 gives an enum value with no named member.
            Return CType(RegValue(Of Integer)("OverrideBalloonState", OverriddenBalloonState.Default), OverriddenBalloonState)
        End Get
        Set(ByVal Value As OverriddenBalloonState)
            ' CInt keeps the stored object an Integer, so the registry store writes a DWORD;
            ' passing the enum itself would make SetValue store the member's name as text.
            Settings.SetValue("OverrideBalloonState", CInt(Value))
        End Set
    End Property

    'track open MS Word documents invoked by this application
    Public Shared Property WinWordPIDs() As List(Of Integer)
        Get
            Dim strPID As String
            Dim il As New List(Of Integer)
            ' A fresh list is built on each get, so changes to the returned list are not stored
            ' until the setter is called with it.
            strPID = Settings.GetValue(Of String)("WinWordPIDs", "")
            ' Empty or missing text gives an empty list without calling the parser.
            If strPID <> "" Then
                il = Utility.GetIntListFromDelimitedString(strPID)
            End If
            Return il
        End Get
        Set(ByVal Value As List(Of Integer))
            Dim strPID As String
            strPID = Utility.GetDelimitedStringFromIntList(Value)
            Settings.SetValue("WinWordPIDs", strPID)
        End Set
    End Property

    Public Shared Property TimeSheet_ReportType() As Integer
        Get
            Return RegValue("TimeSheet_ReportType", 3)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("TimeSheet_ReportType", Value)
        End Set
    End Property

    Public Shared Property TimeSheet_SummaryOnly() As Boolean
        Get
            Return RegValue("TimeSheet_SummaryOnly", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("TimeSheet_SummaryOnly", Value)
        End Set
    End Property

    Public Shared Property TimeSheet_AllStaff() As Boolean
        Get
            Return RegValue("TimeSheet_AllStaff", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("TimeSheet_AllStaff", Value)
        End Set
    End Property

    Public Shared Property TimeSheet_ShowProjects() As Boolean
        Get
            Return RegValue("TimeSheet_ShowProjects", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("TimeSheet_ShowProjects", Value)
        End Set
    End Property

    Public Shared Property TimeSheet_SubTotal() As Boolean
        Get
            Return RegValue("TimeSheet_SubTotal", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("TimeSheet_SubTotal", Value)
        End Set
    End Property

    Public Shared Property TimeSheet_HideNotes() As Boolean
        Get
            Return RegValue("TimeSheet_HideNotes", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("TimeSheet_HideNotes", Value)
        End Set
    End Property

    Public Shared Property TimeSheet_NotesOnNewLine() As Boolean
        Get
            Return RegValue("TimeSheet_NotesOnNewLine", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("TimeSheet_NotesOnNewLine", Value)
        End Set
    End Property

    Public Shared Property TimeSheet_CalculateOverTime() As Boolean
        Get
            Return RegValue("TimeSheet_CalculateOverTime", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("TimeSheet_CalculateOverTime", Value)
        End Set
    End Property

    Public Shared Property TimeSheet_OTRules() As Integer
        Get
            ' The default comes from a database lookup, which runs on every get before RegValue is
            ' called, even when a value is stored, because arguments are evaluated first. The
            ' lookup result goes through Utility.nz with 0 before being used as the default. The
            ' generic (Of Object) read returns the stored object or that default, and CInt turns
            ' it into an Integer.
            Return CInt(RegValue(Of Object)("TimeSheet_OTRules", Utility.nz(Utility.DLookup("OTCalculationType", "tblMyCompanyInfo2", "fldCompanyID = " & Utility.GetEmployeeCompanyID(Utility.GetEmployeeID())), 0)))
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("TimeSheet_OTRules", Value)
        End Set
    End Property

    Public Shared Property TimeSheet_HideStartEnd() As Boolean
        Get
            Return RegValue("TimeSheet_HideStartEnd", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("TimeSheet_HideStartEnd", Value)
        End Set
    End Property

    Public Shared Property TimeSheet_ShowZeroAmts() As Boolean
        Get
            Return RegValue("TimeSheet_ShowZeroAmts", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("TimeSheet_ShowZeroAmts", Value)
        End Set
    End Property

    Public Shared Property TimeSheet_Begin() As DateTime
        Get
            ' Stored as an OLE Automation date number, a Double whose whole part counts days and
            ' whose fraction is the time of day. The registry store writes the Double as text,
            ' which GetValue(Of Double) converts back before FromOADate. The default is the
            ' current moment, so a missing value reads as now.
            Return DateTime.FromOADate(Settings.GetValue(Of Double)("TimeSheet_Begin", DateTime.Now.ToOADate))
        End Get
        Set(ByVal Value As DateTime)
            Settings.SetValue("TimeSheet_Begin", Value.ToOADate)
        End Set
    End Property

    Public Shared Property TimeSheet_End() As DateTime
        Get
            ' Same OLE Automation number scheme as TimeSheet_Begin, also defaulting to the current
            ' moment.
            Return DateTime.FromOADate(Settings.GetValue(Of Double)("TimeSheet_End", DateTime.Now.ToOADate))
        End Get
        Set(ByVal Value As DateTime)
            Settings.SetValue("TimeSheet_End", Value.ToOADate)
        End Set
    End Property

    Public Shared ReadOnly Property LockoutServerSelect() As Boolean
        Get
            ' Read-only in this class; the Boolean overload gives False when nothing is stored.
            Return RegValue("LockoutServerSelect", False)
        End Get
    End Property

    ''' <summary>
    ''' Window size plus maximized flag, with the text form W,H for a normal window and -1,-1 for a
    ''' maximized one. Convert and ConvertBack are inverses for normal sizes. A maximized window
    ''' loses its width and height in the text and reads back with width and height -1 and
    ''' IsMaximized True.
    ''' </summary>
    Public Class WindowSize
        Public Property Width() As Integer
        Public Property Height() As Integer
        Public Property IsMaximized() As Boolean

        Public Sub New(ByVal w As Integer, ByVal h As Integer, ByVal m As Boolean)
            Me.Width = w
            Me.Height = h
            Me.IsMaximized = m
        End Sub

        ''' <summary>
        ''' A Nothing argument raises here, since IsMaximized is read first. Example:
        ''' WindowSize(1024, 768, False) gives 1024,768.
        ''' </summary>
        Public Shared Function Convert(ByVal value As WindowSize) As String
            If value.IsMaximized Then
                Return "-1,-1"
            Else
                Return value.Width.ToString & "," & value.Height.ToString
            End If
        End Function

        ''' <summary>
        ''' Lenient parse: bad parts become zeros instead of raising.
        ''' </summary>
        Public Shared Function ConvertBack(ByVal value As String) As WindowSize
            ' Missing or empty text gives a 0 by 0 size that is not maximized.
            If Utility.nz(value, "") = "" Then
                Return New WindowSize(0, 0, False)
            End If

            Dim arr() As String = value.Split(","c)
            Dim tempWidth As Integer = 0
            Dim tempHeight As Integer = 0
            Dim tempMaximized As Boolean = False
            ' The TryParse results are ignored, so a part that does not parse stays 0. Example:
            ' abc,600 gives width 0 and height 600, and text with no comma such as 900 gives width
            ' 900 and height 0. Parts after the second are ignored.
            Integer.TryParse(arr(0), tempWidth)
            If arr.Length > 1 Then
                Integer.TryParse(arr(1), tempHeight)
            End If

            ' Only the exact pair -1,-1 marks a maximized window; -1,500 is a normal size with a
            ' negative width.
            If tempWidth = -1 AndAlso tempHeight = -1 Then
                tempMaximized = True
            End If

            Return New WindowSize(tempWidth, tempHeight, tempMaximized)
        End Function
    End Class

    Public Shared Property InvoiceFormSize() As WindowSize
        Get
            ' An empty default means a first read returns 0 by 0 and not maximized;
            ' ProgressBillFormSize and FormLetterFormSize below behave the same way.
            Return WindowSize.ConvertBack(Settings.GetValue(Of String)("InvoiceFormSize", ""))
        End Get
        Set(ByVal Value As WindowSize)
            Settings.SetValue("InvoiceFormSize", WindowSize.Convert(Value))
        End Set
    End Property

    Public Shared Property ProgressBillFormSize() As WindowSize
        Get
            Return WindowSize.ConvertBack(Settings.GetValue(Of String)("ProgressBillFormSize", ""))
        End Get
        Set(ByVal Value As WindowSize)
            Settings.SetValue("ProgressBillFormSize", WindowSize.Convert(Value))
        End Set
    End Property

    Public Shared Property FormLetterFormSize() As WindowSize
        Get
            Return WindowSize.ConvertBack(Settings.GetValue(Of String)("FormLetterFormSize", ""))
        End Get
        Set(ByVal Value As WindowSize)
            Settings.SetValue("FormLetterFormSize", WindowSize.Convert(Value))
        End Set
    End Property

    Public Shared Property UseCustomMarginsAppointment() As Boolean
        Get
            ' The three custom-margin flags default to True when nothing is stored.
            Return RegValue("UseCustomMarginsAppointment", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("UseCustomMarginsAppointment", Value)
        End Set
    End Property

    Public Shared Property UseCustomMarginsContact() As Boolean
        Get
            Return RegValue("UseCustomMarginsContact", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("UseCustomMarginsContact", Value)
        End Set
    End Property

    Public Shared Property UseCustomMarginsProject() As Boolean
        Get
            Return RegValue("UseCustomMarginsProject", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("UseCustomMarginsProject", Value)
        End Set
    End Property

    Public Shared Property LeftMarginAppointment() As Double
        Get
            ' Margins are Doubles and go through the Double overload, stored as culture-formatted
            ' text; 0.5 is the default for left and right margins and 0.25 for top and bottom.
            Return RegValue("LeftMarginAppointment", 0.5)
        End Get
        Set(ByVal Value As Double)
            Settings.SetValue("LeftMarginAppointment", Value)
        End Set
    End Property

    Public Shared Property LeftMarginContact() As Double
        Get
            Return RegValue("LeftMarginContact", 0.5)
        End Get
        Set(ByVal Value As Double)
            Settings.SetValue("LeftMarginContact", Value)
        End Set
    End Property

    Public Shared Property LeftMarginProject() As Double
        Get
            Return RegValue("LeftMarginProject", 0.5)
        End Get
        Set(ByVal Value As Double)
            Settings.SetValue("LeftMarginProject", Value)
        End Set
    End Property

    Public Shared Property RightMarginAppointment() As Double
        Get
            Return RegValue("RightMarginAppointment", 0.5)
        End Get
        Set(ByVal Value As Double)
            Settings.SetValue("RightMarginAppointment", Value)
        End Set
    End Property

    Public Shared Property RightMarginContact() As Double
        Get
            Return RegValue("RightMarginContact", 0.5)
        End Get
        Set(ByVal Value As Double)
            Settings.SetValue("RightMarginContact", Value)
        End Set
    End Property

    Public Shared Property RightMarginProject() As Double
        Get
            Return RegValue("RightMarginProject", 0.5)
        End Get
        Set(ByVal Value As Double)
            Settings.SetValue("RightMarginProject", Value)
        End Set
    End Property

    Public Shared Property TopMarginAppointment() As Double
        Get
            Return RegValue("TopMarginAppointment", 0.25)
        End Get
        Set(ByVal Value As Double)
            Settings.SetValue("TopMarginAppointment", Value)
        End Set
    End Property

    Public Shared Property TopMarginContact() As Double
        Get
            Return RegValue("TopMarginContact", 0.25)
        End Get
        Set(ByVal Value As Double)
            Settings.SetValue("TopMarginContact", Value)
        End Set
    End Property

    Public Shared Property TopMarginProject() As Double
        Get
            Return RegValue("TopMarginProject", 0.25)
        End Get
        Set(ByVal Value As Double)
            Settings.SetValue("TopMarginProject", Value)
        End Set
    End Property

    Public Shared Property BottomMarginAppointment() As Double
        Get
            Return RegValue("BottomMarginAppointment", 0.25)
        End Get
        Set(ByVal Value As Double)
            Settings.SetValue("BottomMarginAppointment", Value)
        End Set
    End Property

    Public Shared Property BottomMarginContact() As Double
        Get
            Return RegValue("BottomMarginContact", 0.25)
        End Get
        Set(ByVal Value As Double)
            Settings.SetValue("BottomMarginContact", Value)
        End Set
    End Property


    Public Shared Property BottomMarginProject() As Double
        Get
            Return RegValue("BottomMarginProject", 0.25)
        End Get
        Set(ByVal Value As Double)
            Settings.SetValue("BottomMarginProject", Value)
        End Set
    End Property

    Public Shared Property ViewPaidInvoices() As Boolean
        Get
            Return RegValue("ViewPaidInvoices", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ViewPaidInvoices", Value)
        End Set
    End Property

    Public Shared Property ViewAllContactsClientParagraph() As Boolean
        Get
            Return RegValue("ViewAllContactsClientParagraph", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ViewAllContactsClientParagraph", Value)
        End Set
    End Property

    Public Shared Property EditPortalDocumentDetails() As Boolean
        Get
            Return RegValue("EditPortalDocumentDetails", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("EditPortalDocumentDetails", Value)
        End Set
    End Property

    Public Shared Property ProjectNotesDocViewerLocation() As Point
        Get
            Dim strLoc As String
            ' Same X,Y scheme and reset rules as ALLocation.
            strLoc = Settings.GetValue(Of String)("ProjectNotesDocViewerLocation", "0,0")
            'protect against badly formatted registry entries
            If String.IsNullOrEmpty(strLoc) Then
                strLoc = "0,0"
            End If

            If strLoc.Split(Chr(44)).Count <> 2 Then strLoc = "0,0"

            Dim arr() As String = strLoc.Split(CChar(","))
            Return New Point(Integer.Parse(arr(0)), Integer.Parse(arr(1)))
        End Get
        Set(ByVal Value As Point)
            Dim strLoc As String
            strLoc = String.Format("{0},{1}", Value.X, Value.Y)
            Settings.SetValue("ProjectNotesDocViewerLocation", strLoc)
        End Set
    End Property

    Public Shared Property ProjectNotesDocViewerMoved() As Boolean
        Get
            Return RegValue("ProjectNotesDocViewerMoved", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ProjectNotesDocViewerMoved", Value)
        End Set
    End Property


    Public Shared Property ScheduleDocViewerLocation() As Point
        Get
            Dim strLoc As String
            ' Same X,Y scheme and reset rules as ALLocation.
            strLoc = Settings.GetValue(Of String)("ScheduleDocViewerLocation", "0,0")
            'protect against badly formatted registry entries
            If String.IsNullOrEmpty(strLoc) Then
                strLoc = "0,0"
            End If

            If strLoc.Split(Chr(44)).Count <> 2 Then strLoc = "0,0"

            Dim arr() As String = strLoc.Split(CChar(","))
            Return New Point(Integer.Parse(arr(0)), Integer.Parse(arr(1)))
        End Get
        Set(ByVal Value As Point)
            Dim strLoc As String
            strLoc = String.Format("{0},{1}", Value.X, Value.Y)
            Settings.SetValue("ScheduleDocViewerLocation", strLoc)
        End Set
    End Property

    Public Shared Property ScheduleDocViewerMoved() As Boolean
        Get
            Return RegValue("ScheduleDocViewerMoved", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ScheduleDocViewerMoved", Value)
        End Set
    End Property

    Private Shared Function CreateRegistryKey(ByVal name As String) As RegistryKey
        ' Opens the subkey under HKEY_CURRENT_USER if it exists or creates it if not, and returns
        ' the open key; RegKey closes the result immediately.
        Return My.Computer.Registry.CurrentUser.CreateSubKey(name)
    End Function

    'project list form workspace
    Public Shared Property wListStaff() As Integer
        Get
            ' Migration step. The old wListStaff value is read as an Integer and, if it is
            ' nonzero, deleted; the width itself is read from bListStaff with default 125. The old
            ' number is not copied over, so a user who had 150 under the old name gets 125 until a
            ' width is saved. A missing old value reads as 0 and nothing is deleted.
            If Settings.GetValue(Of Integer)("wListStaff", 0) Then Settings.DeleteValue("wListStaff")
            ' The Integer overload also gives 125 when the stored text does not parse.
            Return RegValue("bListStaff", 125)
        End Get
        Set(ByVal Value As Integer)
            ' Writes only the b-prefixed name, so this setter does not recreate the old name once
            ' it has been deleted.
            Settings.SetValue("bListStaff", Value)
        End Set
    End Property

    Public Shared Property wListAssignment() As Integer
        Get
            ' Same migration as wListStaff: the old name is deleted when nonzero, and the width
            ' comes from bListAssignment with default 125.
            If Settings.GetValue(Of Integer)("wListAssignment", 0) Then Settings.DeleteValue("wListAssignment")
            Return RegValue("bListAssignment", 125)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListAssignment", Value)
        End Set
    End Property

    Public Shared Property wListLocation() As Integer
        Get
            ' Same migration, with a default of 100 for bListLocation.
            If Settings.GetValue(Of Integer)("wListLocation", 0) Then Settings.DeleteValue("wListLocation")
            Return RegValue("bListLocation", 100)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListLocation", Value)
        End Set
    End Property

    Public Shared Property wListNote() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListNote", 0) Then Settings.DeleteValue("wListNote")
            ' Same migration, with a default of 221 for bListNote.
            Return RegValue("bListNote", 221)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListNote", Value)
        End Set
    End Property

    Public Shared Property wListBeginDate() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListBeginDate", 0) Then Settings.DeleteValue("wListBeginDate")
            Return RegValue("bListBeginDate", 65)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListBeginDate", Value)
        End Set
    End Property

    Public Shared Property wListBeginTime() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListBeginTime", 0) Then Settings.DeleteValue("wListBeginTime")
            Return RegValue("bListBeginTime", 60)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListBeginTime", Value)
        End Set
    End Property

    Public Shared Property wListCompletedDate() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListCompletedDate", 0) Then Settings.DeleteValue("wListCompletedDate")
            Return RegValue("bListCompletedDate", 65)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListCompletedDate", Value)
        End Set
    End Property

    Public Shared Property wListCompletedTime() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListCompletedTime", 0) Then Settings.DeleteValue("wListCompletedTime")
            Return RegValue("bListCompletedTime", 60)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListCompletedTime", Value)
        End Set
    End Property

    Public Shared Property wListBudget() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListBudget", 0) Then Settings.DeleteValue("wListBudget")
            Return RegValue("bListBudget", 55)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListBudget", Value)
        End Set
    End Property

    Public Shared Property wListActualHours() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListActualHours", 0) Then Settings.DeleteValue("wListActualHours")
            Return RegValue("bListActualHours", 40)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListActualHours", Value)
        End Set
    End Property

    Public Shared Property wListPriority() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListPriority", 0) Then Settings.DeleteValue("wListPriority")
            Return RegValue("bListPriority", 35)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListPriority", Value)
        End Set
    End Property

    Public Shared Property wListDone() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListDone", 0) Then Settings.DeleteValue("wListDone")
            Return RegValue("bListDone", 35)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListDone", Value)
        End Set
    End Property

    Public Shared Property wListForm() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListForm", 0) Then Settings.DeleteValue("wListForm")
            ' Same migration for the form width, defaulting to 1024 under bListForm.
            Return RegValue("bListForm", 1024)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListForm", Value)
        End Set
    End Property

    '2015.1 defect 2173: allow saving value of frmAssignment form height
    Public Shared Property wListFormHeight() As Integer
        Get
            ' Same migration for the form height, defaulting to 611 under bListFormHeight.
            If Settings.GetValue(Of Integer)("wListFormHeight", 0) Then Settings.DeleteValue("wListFormHeight")
            Return RegValue("bListFormHeight", 611)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListFormHeight", Value)
        End Set
    End Property

    Public Shared Property wListFormX() As Integer
        Get
            ' No migration for the form position: X and Y are read and written under their
            ' wListFormX and wListFormY names, default 100 each.
            Return RegValue("wListFormX", 100)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("wListFormX", Value)
        End Set
    End Property

    Public Shared Property wListFormY() As Integer
        Get
            Return RegValue("wListFormY", 100)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("wListFormY", Value)
        End Set
    End Property

    Public Shared Property wListWorkCode() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListWorkCode", 0) Then Settings.DeleteValue("wListWorkCode")
            ' Same migration, with a default of 100 for bListWorkCode.
            Return RegValue("bListWorkCode", 100)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListWorkCode", Value)
        End Set
    End Property

    Public Shared Property wListEndDate() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListEndDate", 0) Then Settings.DeleteValue("wListEndDate")
            Return RegValue("bListEndDate", 65)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListEndDate", Value)
        End Set
    End Property

    Public Shared Property wListOriginalEstimate() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListOriginalEstimate", 0) Then Settings.DeleteValue("wListOriginalEstimate")
            Return RegValue("bListOriginalEstimate", 55)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListOriginalEstimate", Value)
        End Set
    End Property

    Public Shared Property wListTimeRemaining() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListTimeRemaining", 0) Then Settings.DeleteValue("wListTimeRemaining")
            Return RegValue("bListTimeRemaining", 55)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListTimeRemaining", Value)
        End Set
    End Property

    Public Shared Property wListBudgetRate() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListBudgetRate", 0) Then Settings.DeleteValue("wListBudgetRate")
            Return RegValue("bListBudgetRate", 65)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListBudgetRate", Value)
        End Set
    End Property

    Public Shared Property wListBudgetDollars() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListBudgetDollars", 0) Then Settings.DeleteValue("wListBudgetDollars")
            Return RegValue("bListBudgetDollars", 70)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListBudgetDollars", Value)
        End Set
    End Property

    Public Shared Property wListActualRate() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListActualRate", 0) Then Settings.DeleteValue("wListActualRate")
            Return RegValue("bListActualRate", 65)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListActualRate", Value)
        End Set
    End Property

    Public Shared Property wListActualDollars() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListActualDollars", 0) Then Settings.DeleteValue("wListActualDollars")
            Return RegValue("bListActualDollars", 70)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListActualDollars", Value)
        End Set
    End Property

    Public Shared Property wListCostRate() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListCostRate", 0) Then Settings.DeleteValue("wListCostRate")
            Return RegValue("bListCostRate", 65)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListCostRate", Value)
        End Set
    End Property

    Public Shared Property wListCostDollars() As Integer
        Get
            If Settings.GetValue(Of Integer)("wListCostDollars", 0) Then Settings.DeleteValue("wListCostDollars")
            ' Same migration as the other column widths, defaulting to 70 for bListCostDollars.
            Return RegValue("bListCostDollars", 70)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bListCostDollars", Value)
        End Set
    End Property

    Public Shared Property tmrCollapseCombos() As Boolean
        Get
            ' The collapse flags and project budget flags below read with the Boolean overload.
            Return RegValue("tmrCollapseCombos", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("tmrCollapseCombos", Value)
        End Set
    End Property

    Public Shared Property tmrCollapseNotes() As Boolean
        Get
            Return RegValue("tmrCollapseNotes", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("tmrCollapseNotes", Value)
        End Set
    End Property

    Public Shared Property tmrCollapseAssignments() As Boolean
        Get
            Return RegValue("tmrCollapseAssignments", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("tmrCollapseAssignments", Value)
        End Set
    End Property

    Public Shared Property projectBudgetShowCosts() As Boolean
        Get
            Return RegValue("projectBudgetShowCosts", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("projectBudgetShowCosts", Value)
        End Set
    End Property

    Public Shared Property projectBudgetShowBillings() As Boolean
        Get
            Return RegValue("projectBudgetShowBillings", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("projectBudgetShowBillings", Value)
        End Set
    End Property

    Public Shared Property projectBudgetShowWorkCode() As Boolean
        Get
            Return RegValue("projectBudgetShowWorkCode", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("projectBudgetShowWorkCode", Value)
        End Set
    End Property

    Public Shared Property projectBudgetShowLocation() As Boolean
        Get
            Return RegValue("projectBudgetShowLocation", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("projectBudgetShowLocation", Value)
        End Set
    End Property

    Public Shared Property projectBudgetShowCheckList() As Boolean
        Get
            Return RegValue("projectBudgetShowCheckList", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("projectBudgetShowCheckList", Value)
        End Set
    End Property

    Public Shared Property expandNotesTextbox() As Boolean
        Get
            Return RegValue("expandNotesTextbox", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("expandNotesTextbox", Value)
        End Set
    End Property

    Public Shared Property projectBudgetShowBudget() As Boolean
        Get
            ' Three-way read. The value is fetched as text with a sentinel default that a saved
            ' Boolean's text never equals, so getting the sentinel back means nothing has been
            ' stored.
            Dim boolValue = Settings.GetValue(Of String)("projectBudgetShowBudget", "$!$!$!")
            ' In that case the answer is computed from whether BudgetInfoManager reports a Count
            ' above zero. It is not saved, so it is recomputed on each read until the setter
            ' stores a value.
            If boolValue = "$!$!$!" Then
                Dim mgr As New BudgetInfoManager
                ' CStr of the comparison gives True or False, the same text a stored value would
                ' have.
                boolValue = CStr(mgr.Count > 0)
            End If
            ' CBool accepts True or False text and numeric text such as 1; other text raises
            ' InvalidCastException here.
            Return CBool(boolValue)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("projectBudgetShowBudget", Value)
        End Set
    End Property

    'shared on both notes and newproject
    Public Shared Property projectWLMinimized() As Boolean
        Get
            Return RegValue("projectWLMinimized", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("projectWLMinimized", Value)
        End Set
    End Property

    Public Shared Property projectBMinimized() As Boolean
        Get
            Return RegValue("projectBMinimized", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("projectBMinimized", Value)
        End Set
    End Property

    Public Shared Property projectMIMinimized() As Boolean
        Get
            Return RegValue("projectMIMinimized", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("projectMIMinimized", Value)
        End Set
    End Property

    '#Document Backup
    Public Shared Property DocumentBackupPath() As String
        Get
            ' The default points at the root of drive C when nothing is stored.
            Return RegValue(Of String)("DocumentBackupPath", "C:\")
        End Get
        Set(ByVal Value As String)
            Settings.SetValue("DocumentBackupPath", Value)
        End Set
    End Property

    Public Shared Property BackupDestroyedDocuments() As Boolean
        Get
            Return RegValue("BackupDestroyedDocuments", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("BackupDestroyedDocuments", Value)
        End Set
    End Property

    Public Shared Property DeleteFilesOnArchive() As Boolean
        Get
            Return RegValue("DeleteFilesOnArchive", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("DeleteFilesOnArchive", Value)
        End Set
    End Property


    'project review status to be used for those projects to invoice
    Public Shared Property InvoiceNowStatus As Integer
        Get
            Return RegValue("InvoiceNowStatus", 3)
        End Get
        Set(value As Integer)
            Settings.SetValue("InvoiceNowStatus", value)
        End Set
    End Property

    Public Shared Property InvoiceNowDate As DateTime
        Get
            ' DateTime.Now as the default picks the DateTime overload, so a missing value returns
            ' the current time parsed back from its own text.
            Return RegValue("InvoiceNowDate", DateTime.Now)
        End Get
        Set(value As DateTime)
            Settings.SetValue("InvoiceNowDate", value)
        End Set
    End Property

    'Calendar module property
    Public Shared Property CalendarMonthCombined() As Boolean
        Get
            Return RegValue("CalendarMonthCombined", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("CalendarMonthCombined", Value)
        End Set
    End Property

    Public Shared Property CalendarMonthDisplayCount() As Integer
        Get
            Return RegValue("CalendarMonthDisplayCount", 2)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("CalendarMonthDisplayCount", Value)
        End Set
    End Property

    Public Shared Property CalendarWeekCombined() As Boolean
        Get
            Return RegValue("CalendarWeekCombined", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("CalendarWeekCombined", Value)
        End Set
    End Property

    Public Shared Property CalendarWeekDisplayCount() As Integer
        Get
            Return RegValue("CalendarWeekDisplayCount", 2)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("CalendarWeekDisplayCount", Value)
        End Set
    End Property

    Public Shared Property CalendarDayCombined() As Boolean
        Get
            Return RegValue("CalendarDayCombined", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("CalendarDayCombined", Value)
        End Set
    End Property

    Public Shared Property CalendarDayDisplayCount() As Integer
        Get
            Return RegValue("CalendarDayDisplayCount", 2)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("CalendarDayDisplayCount", Value)
        End Set
    End Property

    Public Shared Property ExternalCalendarSize() As Size
        Get
            ' Starts from 950 by 650 and keeps it if anything in the read or parse raises.
            Dim tmp = New Size(950, 650)
            Try
                ' Otherwise the text is parsed by WindowSize.ConvertBack and its maximized flag is
                ' discarded, so a stored -1,-1 becomes a Size of -1 by -1 and an empty stored
                ' value becomes 0 by 0 rather than the default.
                Dim savedSize = WindowSize.ConvertBack(Settings.GetValue(Of String)("ExternalCalendarSize", "950,650"))
                tmp = New Size(savedSize.Width, savedSize.Height)
            Catch ex As Exception

            End Try
            Return tmp
        End Get
        Set(ByVal Value As Size)
            Dim strSize As String
            strSize = String.Format("{0},{1}", Value.Width, Value.Height)
            Settings.SetValue("ExternalCalendarSize", strSize)
        End Set
    End Property

    'external calendar filters
    Public Shared Property ExternalEventTypes() As List(Of Integer)
        Get
            Dim strIds As String
            Dim il As New List(Of Integer)
            ' Each filter list is rebuilt from its stored delimited text on every get; an empty
            ' value gives an empty list, and the setter writes the text form of the given list.
            ' The WIP properties below repeat this pattern under their own value names.
            strIds = Settings.GetValue(Of String)("ExternalEventTypes", "")
            If strIds <> "" Then
                il = Utility.GetIntListFromDelimitedString(strIds)
            End If
            Return il
        End Get
        Set(ByVal Value As List(Of Integer))
            Dim strIds As String
            strIds = Utility.GetDelimitedStringFromIntList(Value)
            Settings.SetValue("ExternalEventTypes", strIds)
        End Set
    End Property

    Public Shared Property ExternalLocations() As List(Of Integer)
        Get
            Dim strLocations As String
            Dim il As New List(Of Integer)
            strLocations = Settings.GetValue(Of String)("ExternalLocations", "")
            If strLocations <> "" Then
                il = Utility.GetIntListFromDelimitedString(strLocations)
            End If
            Return il
        End Get
        Set(ByVal Value As List(Of Integer))
            Dim strLocations As String
            strLocations = Utility.GetDelimitedStringFromIntList(Value)
            Settings.SetValue("ExternalLocations", strLocations)
        End Set
    End Property

    'WIP filters
    Public Shared Property WIPProject() As List(Of Integer)
        Get
            Dim strIds As String
            Dim il As New List(Of Integer)
            strIds = Settings.GetValue(Of String)("WIPProject", "")
            If strIds <> "" Then
                il = Utility.GetIntListFromDelimitedString(strIds)
            End If
            Return il
        End Get
        Set(ByVal Value As List(Of Integer))
            Dim strIds As String
            strIds = Utility.GetDelimitedStringFromIntList(Value)
            Settings.SetValue("WIPProject", strIds)
        End Set
    End Property

    Public Shared Property WIPWorkCode() As List(Of Integer)
        Get
            Dim strIds As String
            Dim il As New List(Of Integer)
            strIds = Settings.GetValue(Of String)("WIPWorkCode", "")
            If strIds <> "" Then
                il = Utility.GetIntListFromDelimitedString(strIds)
            End If
            Return il
        End Get
        Set(ByVal Value As List(Of Integer))
            Dim strIds As String
            strIds = Utility.GetDelimitedStringFromIntList(Value)
            Settings.SetValue("WIPWorkCode", strIds)
        End Set
    End Property

    Public Shared Property WIPWCGroup() As List(Of Integer)
        Get
            Dim strIds As String
            Dim il As New List(Of Integer)
            strIds = Settings.GetValue(Of String)("WIPWCGroup", "")
            If strIds <> "" Then
                il = Utility.GetIntListFromDelimitedString(strIds)
            End If
            Return il
        End Get
        Set(ByVal Value As List(Of Integer))
            Dim strIds As String
            strIds = Utility.GetDelimitedStringFromIntList(Value)
            Settings.SetValue("WIPWCGroup", strIds)
        End Set
    End Property

    Public Shared Property WIPAcctMgr() As List(Of Integer)
        Get
            Dim strIds As String
            Dim il As New List(Of Integer)
            strIds = Settings.GetValue(Of String)("WIPAcctMgr", "")
            If strIds <> "" Then
                il = Utility.GetIntListFromDelimitedString(strIds)
            End If
            Return il
        End Get
        Set(ByVal Value As List(Of Integer))
            Dim strIds As String
            strIds = Utility.GetDelimitedStringFromIntList(Value)
            Settings.SetValue("WIPAcctMgr", strIds)
        End Set
    End Property

    Public Shared Property WIPStaff() As List(Of Integer)
        Get
            Dim strIds As String
            Dim il As New List(Of Integer)
            strIds = Settings.GetValue(Of String)("WIPStaff", "")
            If strIds <> "" Then
                il = Utility.GetIntListFromDelimitedString(strIds)
            End If
            Return il
        End Get
        Set(ByVal Value As List(Of Integer))
            Dim strIds As String
            strIds = Utility.GetDelimitedStringFromIntList(Value)
            Settings.SetValue("WIPStaff", strIds)
        End Set
    End Property

    Public Shared Property WIPBillMgr() As List(Of Integer)
        Get
            Dim strIds As String
            Dim il As New List(Of Integer)
            strIds = Settings.GetValue(Of String)("WIPBillMgr", "")
            If strIds <> "" Then
                il = Utility.GetIntListFromDelimitedString(strIds)
            End If
            Return il
        End Get
        Set(ByVal Value As List(Of Integer))
            Dim strIds As String
            strIds = Utility.GetDelimitedStringFromIntList(Value)
            Settings.SetValue("WIPBillMgr", strIds)
        End Set
    End Property

    Public Shared Property WIPCompanyID() As List(Of Integer)
        Get
            Dim strIds As String
            Dim il As New List(Of Integer)
            ' Stored as WIPCompany, not under the property name.
            strIds = Settings.GetValue(Of String)("WIPCompany", "")
            If strIds <> "" Then
                il = Utility.GetIntListFromDelimitedString(strIds)
            End If
            Return il
        End Get
        Set(ByVal Value As List(Of Integer))
            Dim strIds As String
            strIds = Utility.GetDelimitedStringFromIntList(Value)
            Settings.SetValue("WIPCompany", strIds)
        End Set
    End Property

    Public Shared Property DropFolderFileCount() As Integer
        Get
            Return RegValue("DropFolderFileCount", 0)
        End Get
        Set(ByVal value As Integer)
            Settings.SetValue("DropFolderFileCount", value)
        End Set
    End Property

    'leave this as a DateTime for comparison purposes
    Public Shared Property DontNotifyAgain() As DateTime
        Get
            ' Stored as DontNotifyAgainDate. The DateTime overload returns Utility.NullDate,
            ' parsed back from its own text, when nothing is stored, and also when the stored text
            ' does not parse.
            Return RegValue("DontNotifyAgainDate", Utility.NullDate)
        End Get
        Set(value As DateTime)
            Settings.SetValue("DontNotifyAgainDate", value)
        End Set
    End Property

    Public Shared Property Portal1SunsetNotify() As DateTime
        Get
            Return RegValue("Portal1SunsetNotify", Utility.NullDate)
        End Get
        Set(value As DateTime)
            Settings.SetValue("Portal1SunsetNotify", value)
        End Set
    End Property

    Public Shared ReadOnly Property Portal1DocDownloadPageSize() As Integer
        Get
            ' Read-only page size of 50 unless a value is stored.
            Return RegValue("Portal1DocDownloadPageSize", 50)
        End Get
    End Property

    Private Shared _EmpDptRel As List(Of Integer)
    Private Shared _CalendarEmpDepts As List(Of Integer)
    ''' <summary>
    ''' Parsed once into _CalendarEmpDepts and then served from that field, like CalendarEmployees;
    ''' stored under CalendarEmployeeDepartments.
    ''' </summary>
    Public Shared Property CalendarEmpDepts() As List(Of Integer)
        Get
            If (_CalendarEmpDepts Is Nothing) Then
                _CalendarEmpDepts = Utility.GetIntListFromDelimitedString(Settings.GetValue(Of String)("CalendarEmployeeDepartments", ""))
            End If
            Return _CalendarEmpDepts
        End Get
        Set(ByVal Value As List(Of Integer))
            _CalendarEmpDepts = Value
            Settings.SetValue("CalendarEmployeeDepartments", Utility.GetDelimitedStringFromIntList(_CalendarEmpDepts))
        End Set
    End Property

    'for Feature Upvote -- accessible after v1BaseBuild256
    Public Shared Property FeatureUpvoteIsNew() As Boolean
        Get
            Return RegValue("FeatureUpvoteIsNew", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("FeatureUpvoteIsNew", Value)
        End Set
    End Property

#Region "Extended Form Registry Values"

    ''' <summary>
    ''' Extended-form widths fall back to the matching normal-form property. Evaluating that default
    ''' runs the wListStaff getter, which may delete the old wListStaff value, before the extended
    ''' value is read. Example: with neither bExtendedListStaff nor bListStaff stored the result is
    ''' 125; with bListStaff at 140 it is 140.
    ''' </summary>
    Public Shared Property extendedWListStaff() As Integer
        Get
            Return RegValue("bExtendedListStaff", wListStaff)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListStaff", Value)
        End Set
    End Property
    Public Shared Property extendedWListAssignment() As Integer
        Get
            Return RegValue("bExtendedListAssignment", wListAssignment)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListAssignment", Value)
        End Set
    End Property
    Public Shared Property extendedWListWorkCode() As Integer
        Get
            Return RegValue("bExtendedListWorkCode", wListWorkCode)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListWorkCode", Value)
        End Set
    End Property
    Public Shared Property extendedWListLocation() As Integer
        Get
            Return RegValue("bExtendedListLocation", wListLocation)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListLocation", Value)
        End Set
    End Property
    Public Shared Property extendedWListNote() As Integer
        Get
            Return RegValue("bExtendedListNote", wListNote)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListNote", Value)
        End Set
    End Property
    Public Shared Property extendedWListBeginDate() As Integer
        Get
            Return RegValue("bExtendedListBeginDate", wListBeginDate)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListBeginDate", Value)
        End Set
    End Property
    Public Shared Property extendedWListEndDate() As Integer
        Get
            Return RegValue("bExtendedListEndDate", wListEndDate)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListEndDate", Value)
        End Set
    End Property
    Public Shared Property extendedWListCompletedDate() As Integer
        Get
            Return RegValue("bExtendedListCompletedDate", wListCompletedDate)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListCompletedDate", Value)
        End Set
    End Property
    Public Shared Property extendedWListBudget() As Integer
        Get
            Return RegValue("bExtendedListBudget", wListBudget)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListBudget", Value)
        End Set
    End Property
    Public Shared Property extendedWListActualHours() As Integer
        Get
            Return RegValue("bExtendedListActualHours", wListActualHours)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListActualHours", Value)
        End Set
    End Property
    Public Shared Property extendedWListPriority() As Integer
        Get
            Return RegValue("bExtendedListPriority", wListPriority)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListPriority", Value)
        End Set
    End Property
    Public Shared Property extendedWListDone() As Integer
        Get
            Return RegValue("bExtendedListDone", wListDone)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListDone", Value)
        End Set
    End Property
    Public Shared Property extendedWListOriginalEstimate() As Integer
        Get
            Return RegValue("bExtendedListOriginalEstimate", wListOriginalEstimate)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListOriginalEstimate", Value)
        End Set
    End Property
    Public Shared Property extendedWListTimeRemaining() As Integer
        Get
            Return RegValue("bExtendedListTimeRemaining", wListTimeRemaining)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListTimeRemaining", Value)
        End Set
    End Property
    Public Shared Property extendedWListBudgetRate() As Integer
        Get
            Return RegValue("bExtendedListBudgetRate", wListBudgetRate)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListBudgetRate", Value)
        End Set
    End Property
    Public Shared Property extendedWListBudgetDollars() As Integer
        Get
            Return RegValue("bExtendedListBudgetDollars", wListBudgetDollars)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListBudgetDollars", Value)
        End Set
    End Property
    Public Shared Property extendedWListActualRate() As Integer
        Get
            Return RegValue("bExtendedListActualRate", wListActualRate)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListActualRate", Value)
        End Set
    End Property
    Public Shared Property extendedWListActualDollars() As Integer
        Get
            Return RegValue("bExtendedListActualDollars", wListActualDollars)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListActualDollars", Value)
        End Set
    End Property
    Public Shared Property extendedWListCostRate() As Integer
        Get
            Return RegValue("bExtendedListCostRate", wListCostRate)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListCostRate", Value)
        End Set
    End Property
    Public Shared Property extendedWListCostDollars() As Integer
        Get
            Return RegValue("bExtendedListCostDollars", wListCostDollars)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListCostDollars", Value)
        End Set
    End Property
    Public Shared Property extendedWListForm() As Integer
        Get
            ' The default is the normal form's width, itself 1024 when nothing is stored.
            Return RegValue("bExtendedListForm", wListForm)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListForm", Value)
        End Set
    End Property
    Public Shared Property extendedWListFormHeight() As Integer
        Get
            ' The default is the normal form's height, itself 611 when nothing is stored.
            Return RegValue("bExtendedListFormHeight", wListFormHeight)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("bExtendedListFormHeight", Value)
        End Set
    End Property
    Public Shared Property extendedProjectBudgetShowLocation() As Boolean
        Get
            ' Boolean extended settings follow the same fallback, using the normal setting's
            ' current value as the default.
            Return RegValue("extendedProjectBudgetShowLocation", projectBudgetShowLocation)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("extendedProjectBudgetShowLocation", Value)
        End Set
    End Property
    Public Shared Property extendedProjectBudgetShowWorkCode() As Boolean
        Get
            Return RegValue("extendedProjectBudgetShowWorkCode", projectBudgetShowWorkCode)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("extendedProjectBudgetShowWorkCode", Value)
        End Set
    End Property
    Public Shared Property extendedProjectBudgetShowBudget() As Boolean
        Get
            ' Falls back in two steps: the extended value, then the normal projectBudgetShowBudget
            ' text, then the sentinel. Only when neither is stored is BudgetInfoManager consulted,
            ' and, as in the normal property, the computed answer is not saved.
            Dim boolValue = Settings.GetValue(Of String)("extendedProjectBudgetShowBudget", Settings.GetValue(Of String)("projectBudgetShowBudget", "$!$!$!"))
            If boolValue = "$!$!$!" Then
                Dim mgr As New BudgetInfoManager
                boolValue = CStr(mgr.Count > 0)
            End If
            Return CBool(boolValue)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("extendedProjectBudgetShowBudget", Value)
        End Set
    End Property
    Public Shared Property extendedProjectBudgetShowCosts() As Boolean
        Get
            Return RegValue("extendedProjectBudgetShowCosts", projectBudgetShowCosts)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("extendedProjectBudgetShowCosts", Value)
        End Set
    End Property
    Public Shared Property extendedProjectBudgetShowBillings() As Boolean
        Get
            Return RegValue("extendedProjectBudgetShowBillings", projectBudgetShowBillings)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("extendedProjectBudgetShowBillings", Value)
        End Set
    End Property
    Public Shared Property extendedProjectHideCompleted() As Boolean
        Get
            ' Defaults to ProjectHideCompleted, which reads the ProjectsHideCompleted value.
            Return RegValue("extendedProjectHideCompleted", RegistrySettings.ProjectHideCompleted)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("extendedProjectHideCompleted", Value)
        End Set
    End Property
    'shared on both notes and newproject
    Public Shared Property extendedProjectWLMinimized() As Boolean
        Get
            Return RegValue("extendedProjectWLMinimized", RegistrySettings.projectWLMinimized)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("extendedProjectWLMinimized", Value)
        End Set
    End Property
    Public Shared Property extendedProjectBMinimized() As Boolean
        Get
            Return RegValue("extendedProjectBMinimized", RegistrySettings.projectBMinimized)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("extendedProjectBMinimized", Value)
        End Set
    End Property
    Public Shared Property extendedProjectMIMinimized() As Boolean
        Get
            Return RegValue("extendedProjectMIMinimized", RegistrySettings.projectMIMinimized)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("extendedProjectMIMinimized", Value)
        End Set
    End Property
    Public Shared Property extendedExpandNotesTextbox() As Boolean
        Get
            Return RegValue("extendedExpandNotesTextbox", expandNotesTextbox)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("extendedExpandNotesTextbox", Value)
        End Set
    End Property

#End Region

#Region "Document Request and Upload"

    Public Shared Property ManageRequestShowFilterPanel() As Boolean
        Get
            Return RegValue("ManageRequestShowFilterPanel", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ManageRequestShowFilterPanel", Value)
        End Set
    End Property

    Public Shared Property ManageRequestShowInfoPanel() As Boolean
        Get
            Return RegValue("ManageRequestShowInfoPanel", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ManageRequestShowInfoPanel", Value)
        End Set
    End Property

    Public Shared Property ManageRequestNotDownload() As Boolean
        Get
            Return RegValue("ManageRequestNotDownload", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ManageRequestNotDownload", Value)
        End Set
    End Property

    Public Shared Property ManageRequestDownload() As Boolean
        Get
            Return RegValue("ManageRequestDownload", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ManageRequestDownload", Value)
        End Set
    End Property

    Public Shared Property ManageRequestSentByAll() As Boolean
        Get
            Return RegValue("ManageRequestSentByAll", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ManageRequestSentByAll", Value)
        End Set
    End Property

    Public Shared Property ManageRequestSignatureStatus() As String
        Get
            ' A String literal as the default picks the generic RegValue with T = String, not one
            ' of the typed overloads.
            Return RegValue("ManageRequestSignatureStatus", "")
        End Get
        Set(ByVal Value As String)
            Settings.SetValue("ManageRequestSignatureStatus", Value)
        End Set
    End Property

    Public Shared Property ManageRequestLastNotification() As Boolean
        Get
            Return RegValue("ManageRequestLastNotification", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ManageRequestLastNotification", Value)
        End Set
    End Property

    Public Shared Property ManageRequestLastNotificationDays() As Integer
        Get
            Return RegValue("ManageRequestLastNotificationDays", 7)
        End Get
        Set(ByVal Value As Integer)
            Settings.SetValue("ManageRequestLastNotificationDays", Value)
        End Set
    End Property

    Public Shared Property ManageRequestSentByNames() As String
        Get
            Return RegValue("ManageRequestSentByNames", "")
        End Get
        Set(ByVal Value As String)
            Settings.SetValue("ManageRequestSentByNames", Value)
        End Set
    End Property

    Public Shared Property ManageRequestFormLetterGroupAll() As Boolean
        Get
            Return RegValue("ManageRequestFormLetterGroupAll", True)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ManageRequestFormLetterGroupAll", Value)
        End Set
    End Property

    Public Shared Property ManageRequestFormLetterGroups() As String
        Get
            Return RegValue("ManageRequestFormLetterGroups", "")
        End Get
        Set(ByVal Value As String)
            Settings.SetValue("ManageRequestFormLetterGroups", Value)
        End Set
    End Property

    Public Shared Property ManageRequestDataRange() As Boolean
        Get
            Return RegValue("ManageRequestDataRange", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("ManageRequestDataRange", Value)
        End Set
    End Property

    Public Shared Property ManageRequestsFormSize() As WindowSize
        Get
            ' Uses the WindowSize text form; a first read gives 0 by 0, not maximized.
            Return WindowSize.ConvertBack(Settings.GetValue(Of String)("ManageRequestsFormSize", ""))
        End Get
        Set(ByVal Value As WindowSize)
            Settings.SetValue("ManageRequestsFormSize", WindowSize.Convert(Value))
        End Set
    End Property

#End Region

#Region "Crexendo VoIP Service"
    Public Shared Property CrexendoEnabled As Boolean
        Get
            ' Flags and text for the VoIP integration are kept under dotted value names; the
            ' per-extension functions below pair a one-argument reader with a two-argument writer.
            Return RegValue("Crexendo.Enabled", False)
        End Get
        Set(Value As Boolean)
            Settings.SetValue("Crexendo.Enabled", Value)
        End Set
    End Property
    Public Shared Property CrexendoToken As String
        Get
            Return RegValue("Crexendo.Token", String.Empty)
        End Get
        Set(value As String)
            Settings.SetValue("Crexendo.Token", value)
        End Set
    End Property
    Public Shared Function CrexendoAlertIncomingCall(ByVal [extension] As String) As Boolean
        ' The extension text is appended after the last dot, so each extension has its own value,
        ' and an extension never stored reads as True.
        Return RegValue(String.Format("Crexendo.Alerts.Incoming.Call.{0}", [extension]), True)
    End Function
    Public Shared Function CrexendoAlertIncomingCall(ByVal [extension] As String, ByVal enabled As Boolean) As Boolean
        ' Writes the flag, then returns it read back through the one-argument overload, so the
        ' caller gets the value as the store now parses it rather than the argument itself.
        Settings.SetValue(String.Format("Crexendo.Alerts.Incoming.Call.{0}", [extension]), enabled)
        Return CrexendoAlertIncomingCall([extension])
    End Function
    Public Shared Function CrexendoAlertOutgoingCall(ByVal [extension] As String) As Boolean
        Return RegValue(String.Format("Crexendo.Alerts.Outgoing.Call.{0}", [extension]), True)
    End Function
    Public Shared Function CrexendoAlertOutgoingCall(ByVal [extension] As String, ByVal enabled As Boolean) As Boolean
        Settings.SetValue(String.Format("Crexendo.Alerts.Outgoing.Call.{0}", [extension]), enabled)
        Return CrexendoAlertOutgoingCall([extension])
    End Function
    Public Shared Function CrexendoAlertCallStarted(ByVal [extension] As String) As Boolean
        Return RegValue(String.Format("Crexendo.Alerts.Call.Started.{0}", [extension]), True)
    End Function
    Public Shared Function CrexendoAlertCallStarted(ByVal [extension] As String, ByVal enabled As Boolean) As Boolean
        Settings.SetValue(String.Format("Crexendo.Alerts.Call.Started.{0}", [extension]), enabled)
        Return CrexendoAlertCallStarted([extension])
    End Function
    Public Shared Function CrexendoAlertCallEnded(ByVal [extension] As String) As Boolean
        Return RegValue(String.Format("Crexendo.Alerts.Call.Ended.{0}", [extension]), True)
    End Function
    Public Shared Function CrexendoAlertCallEnded(ByVal [extension] As String, ByVal enabled As Boolean) As Boolean
        Settings.SetValue(String.Format("Crexendo.Alerts.Call.Ended.{0}", [extension]), enabled)
        Return CrexendoAlertCallEnded([extension])
    End Function
    Public Shared Function CrexendoAlertOnHold(ByVal [extension] As String) As Boolean
        Return RegValue(String.Format("Crexendo.Alerts.On.Hold.{0}", [extension]), True)
    End Function
    Public Shared Function CrexendoAlertOnHold(ByVal [extension] As String, ByVal enabled As Boolean) As Boolean
        Settings.SetValue(String.Format("Crexendo.Alerts.On.Hold.{0}", [extension]), enabled)
        Return CrexendoAlertOnHold([extension])
    End Function
    Public Shared Function CrexendoAlertOffHold(ByVal [extension] As String) As Boolean
        Return RegValue(String.Format("Crexendo.Alerts.Off.Hold.{0}", [extension]), True)
    End Function
    Public Shared Function CrexendoAlertOffHold(ByVal [extension] As String, ByVal enabled As Boolean) As Boolean
        Settings.SetValue(String.Format("Crexendo.Alerts.Off.Hold.{0}", [extension]), enabled)
        Return CrexendoAlertOffHold([extension])
    End Function
    Public Shared Function CrexendoAlertVoicemail(ByVal [extension] As String) As Boolean
        Return RegValue(String.Format("Crexendo.Alerts.Voicemail.{0}", [extension]), True)
    End Function
    Public Shared Function CrexendoAlertVoicemail(ByVal [extension] As String, ByVal enabled As Boolean) As Boolean
        Settings.SetValue(String.Format("Crexendo.Alerts.Voicemail.{0}", [extension]), enabled)
        Return CrexendoAlertVoicemail([extension])
    End Function
    Public Shared Function CrexendoAlertCallRecording(ByVal [extension] As String) As Boolean
        Return RegValue(String.Format("Crexendo.Alerts.CallRecording.{0}", [extension]), True)
    End Function
    Public Shared Function CrexendoAlertCallRecording(ByVal [extension] As String, ByVal enabled As Boolean) As Boolean
        Settings.SetValue(String.Format("Crexendo.Alerts.CallRecording.{0}", [extension]), enabled)
        Return CrexendoAlertCallRecording([extension])
    End Function
    Public Shared Function CrexendoDownloadVoicemails(ByVal [extension] As String) As Boolean
        ' Same read and write pairing as the alert functions; every per-extension option in this
        ' region defaults to True.
        Return RegValue(String.Format("Crexendo.Download.Voicemails.{0}", [extension]), True)
    End Function
    Public Shared Function CrexendoDownloadVoicemails(ByVal [extension] As String, ByVal enabled As Boolean) As Boolean
        Settings.SetValue(String.Format("Crexendo.Download.Voicemails.{0}", [extension]), enabled)
        Return CrexendoDownloadVoicemails([extension])
    End Function
    Public Shared Function CrexendoUnknownVoicemailsToUnspecified(ByVal [extension] As String) As Boolean
        Return RegValue(String.Format("Crexendo.Unknown.Voicemails.To.Unspecified.{0}", [extension]), True)
    End Function
    Public Shared Function CrexendoUnknownVoicemailsToUnspecified(ByVal [extension] As String, ByVal enabled As Boolean) As Boolean
        Settings.SetValue(String.Format("Crexendo.Unknown.Voicemails.To.Unspecified.{0}", [extension]), enabled)
        Return CrexendoUnknownVoicemailsToUnspecified([extension])
    End Function
    Public Shared Function CrexendoVoicemailTranscriptionAsNotes(ByVal [extension] As String) As Boolean
        Return RegValue(String.Format("Crexendo.Voicemail.Transcription.As.Notes.{0}", [extension]), True)
    End Function
    Public Shared Function CrexendoVoicemailTranscriptionAsNotes(ByVal [extension] As String, ByVal enabled As Boolean) As Boolean
        Settings.SetValue(String.Format("Crexendo.Voicemail.Transcription.As.Notes.{0}", [extension]), enabled)
        Return CrexendoVoicemailTranscriptionAsNotes([extension])
    End Function
    Public Shared Function CrexendoDownloadCallRecordings(ByVal [extension] As String) As Boolean
        Return RegValue(String.Format("Crexendo.Download.CallRecordings.{0}", [extension]), True)
    End Function
    Public Shared Function CrexendoDownloadCallRecordings(ByVal [extension] As String, ByVal enabled As Boolean) As Boolean
        Settings.SetValue(String.Format("Crexendo.Download.CallRecordings.{0}", [extension]), enabled)
        Return CrexendoDownloadCallRecordings([extension])
    End Function
    Public Shared Function CrexendoUnknownCallRecordingsToUnspecified(ByVal [extension] As String) As Boolean
        Return RegValue(String.Format("Crexendo.Unknown.CallRecordings.To.Unspecified.{0}", [extension]), True)
    End Function
    Public Shared Function CrexendoUnknownCallRecordingsToUnspecified(ByVal [extension] As String, ByVal enabled As Boolean) As Boolean
        Settings.SetValue(String.Format("Crexendo.Unknown.CallRecordings.To.Unspecified.{0}", [extension]), enabled)
        Return CrexendoUnknownCallRecordingsToUnspecified([extension])
    End Function
    Public Shared Function CrexendoCallRecordingTranscriptionAsNotes(ByVal [extension] As String) As Boolean
        Return RegValue(String.Format("Crexendo.CallRecording.Transcription.As.Notes.{0}", [extension]), True)
    End Function
    Public Shared Function CrexendoCallRecordingTranscriptionAsNotes(ByVal [extension] As String, ByVal enabled As Boolean) As Boolean
        Settings.SetValue(String.Format("Crexendo.CallRecording.Transcription.As.Notes.{0}", [extension]), enabled)
        Return CrexendoCallRecordingTranscriptionAsNotes([extension])
    End Function
    Public Shared Function CrexendoAlwaysMakeCallsOnExtension() As String
        ' A single value, not per extension; String.Empty when not stored.
        Return RegValue(Of String)("Crexendo.Always.Make.Calls.On.Extension", String.Empty)
    End Function
    ''' <summary>
    ''' No return type is declared, so this returns Object; it writes the extension and returns the
    ''' value read back.
    ''' </summary>
    Public Shared Function CrexendoAlwaysMakeCallsOnExtension(ByVal [extension] As String)
        Settings.SetValue("Crexendo.Always.Make.Calls.On.Extension", [extension])
        Return CrexendoAlwaysMakeCallsOnExtension()
    End Function
#End Region

    Private Shared _debugLoggingInitialized As Boolean = False
    Private Shared _debugLogging As Boolean = False
    ''' <summary>
    ''' Read once per process: after the first get the kept flag is returned, so a change to the
    ''' stored value takes effect only in a new process.
    ''' </summary>
    Public Shared ReadOnly Property DebugLogging As Boolean
        Get
            If Not _debugLoggingInitialized Then
                _debugLogging = RegValue("DebugLogging", False)
                _debugLoggingInitialized = True
            End If
            Return _debugLogging
        End Get
    End Property

    Public Shared Property UseTitleCase() As Boolean
        Get
            Return RegValue("UseTitleCase", False)
        End Get
        Set(value As Boolean)
            Settings.SetValue("UseTitleCase", value)
        End Set
    End Property

    Public Shared Property ImportChildren As Boolean
        Get
            Return RegValue("ImportChildren", False)
        End Get
        Set(value As Boolean)
            Settings.SetValue("ImportChildren", value)
        End Set
    End Property

    Public Shared Property OverWriteNames As Boolean
        Get
            Return RegValue("OverWriteNames", False)
        End Get
        Set(value As Boolean)
            Settings.SetValue("OverWriteNames", value)
        End Set
    End Property

    Public Shared Property SuppressMessage As Boolean
        Get
            Return RegValue("SuppressMessage", False)
        End Get
        Set(value As Boolean)
            Settings.SetValue("SuppressMessage", value)
        End Set
    End Property
    Public Shared Property ImportType As Integer
        Get
            Return RegValue("ImportType", 0)
        End Get
        Set(value As Integer)
            Settings.SetValue("ImportType", value)
        End Set
    End Property

    Public Shared Property SyncDirection As String
        Get
            ' SyncDirection and the two text values that follow use a String default, so they go
            ' through the generic RegValue and read as empty text until set.
            Return RegValue("SyncDirection", "")
        End Get
        Set(value As String)
            Settings.SetValue("SyncDirection", value)
        End Set
    End Property

    Public Shared Property LacerteFolder As String
        Get
            Return RegValue("LacerteFolder", "")
        End Get
        Set(value As String)
            Settings.SetValue("LacerteFolder", value)
        End Set
    End Property

    Public Shared Property LacerteYear As String
        Get
            Return RegValue("LacerteYear", "")
        End Get
        Set(value As String)
            Settings.SetValue("LacerteYear", value)
        End Set
    End Property

#Region "Filecenter Settings"
    Public Shared ReadOnly Property FileCenterRegKeyExists As Boolean
        Get
            ' Reads a machine-wide key under HKEY_LOCAL_MACHINE directly, not through Settings, so
            ' UseFakeReg has no effect here. Registry.GetValue returns Nothing when the key is
            ' missing and the given default when only the value is missing; both compare equal to
            ' the empty string, so either case gives False.
            Return My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\FileCenter", "InstallRoot", "") <> ""
        End Get
    End Property

    Public Shared ReadOnly Property FileCenterInstall As String
        Get
            ' Returns Nothing when the key or value is missing, otherwise the stored install root
            ' converted to String.
            Return My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\FileCenter", "InstallRoot", Nothing)
        End Get
    End Property

    Public Shared ReadOnly Property FileCenterIsInstalledForCurrentUser As Boolean
        Get
            ' The default 0 covers a missing value; a missing key yields Nothing instead.
            Dim noifo = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\FileCenter", "IsCurrentUser", "0")
            ' Nothing compares equal to the empty string, so a missing key and a missing value
            ' both return False; any other text, such as 1, returns True.
            If noifo = "" OrElse noifo = "0" Then
                Return False
            End If

            Return True
        End Get
    End Property
#End Region

    ' track the "don't show again" mode for this user for additional APX Importer pop-ups
    Public Shared Property APXDontNotifyAgain() As Boolean
        Get
            ' Both pop-up flags read with the Boolean overload and stay False until stored.
            Return RegValue("APXDontNotifyAgain", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("APXDontNotifyAgain", Value)
        End Set
    End Property
    Public Shared Property APXDontShowOldRecurringSchedulesAgain() As Boolean
        Get
            Return RegValue("APXDontShowOldRecurringSchedulesAgain", False)
        End Get
        Set(ByVal Value As Boolean)
            Settings.SetValue("APXDontShowOldRecurringSchedulesAgain", Value)
        End Set
    End Property
End Class
