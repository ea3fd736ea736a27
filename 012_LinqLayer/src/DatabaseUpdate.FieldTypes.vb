' Declares, inside the partial DatabaseUpdate class, a private parameterless delegate type and a
' FieldTypes enum whose members carry explicit, non-contiguous numeric codes.
Imports System.Data.Linq.Mapping
Imports Microsoft.Win32
Imports System.Windows.Forms

Partial Public Class DatabaseUpdate
    Implements IDisposable
    Private Delegate Sub VersionUpdatedEventHandler()

    Enum FieldTypes
        fType_Bool = 1
        fType_Integer = 3
        fType_Long = 4
        fType_Currency = 5
        fType_Single = 6
        fType_Double = 7
        fType_DateTime = 8
        fType_Text = 10
        fType_Binary = 11
        fType_Memo = 12
        fType_GUID = 15
        fType_AutoNumber = 16
    End Enum

End Class
