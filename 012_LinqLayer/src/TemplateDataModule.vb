Imports System.Runtime.CompilerServices
''' <summary>
''' Extension functions that normalise one value of a TemplateData into an Integer or String array,
''' using the runtime type of the value found under the key.
''' </summary>
Module TemplateDataModule
    <Extension()>
    Public Function ConvertToIntArray(Data As TemplateData, key As String) As Integer()
        Dim data_item = Data(key)
        Dim ids As Integer()

        ' A Nothing value makes GetType throw NullReferenceException. The branches compare exact
        ' types, so a value such as a Long or a List(Of Integer) matches none of them, and the
        ' function returns Nothing.
        Dim t = data_item.GetType
        If t = GetType(Integer) Then
            ids = New Integer() {CInt(data_item)}
        ElseIf t = GetType(Integer()) Then
            ' The stored array object itself is returned, not a copy.
            ids = data_item
        ElseIf t = GetType(String) Then
            ' Unlike the Object() branch, a non-numeric string throws FormatException here.
            ids = New Integer() {Integer.Parse(CStr(data_item))}
        ElseIf t = GetType(String()) Then
            ' A bad element throws FormatException here and is not caught.
            ids = CType(data_item, String()).Select(Function(x)
                                                        Return Integer.Parse(x)
                                                    End Function).ToArray
        ElseIf t = GetType(Object()) Then
            ' One element that fails to parse makes the whole result Nothing. For example, {"12",
            ' 7} gives {12, 7}, but {"12", "x"} gives Nothing.
            Try
                ids = CType(data_item, Object()).Select(Function(x)
                                                            ' Integer elements go through CStr and are parsed
                                                            ' back, so 7 becomes "7" and then 7 again.
                                                            Return Integer.Parse(CStr(x))
                                                        End Function).ToArray
            Catch ex As Exception

            End Try
        End If

        ' Nothing when no branch matched or an Object() element failed to parse.
        Return ids
    End Function

    <Extension()>
    Public Function ConvertToStringArray(Data As TemplateData, key As String) As String()
        Dim data_item = Data(key)
        Dim ids As String()

        Dim t = data_item.GetType
        If t = GetType(Integer) Then
            ids = New String() {data_item.ToString()}
        ElseIf t = GetType(Integer()) Then
            ' Each number becomes its decimal text, for example {3, 40} gives {"3", "40"}.
            ids = CType(data_item, Integer()).Select(Function(x)
                                                         Return x.ToString()
                                                     End Function).ToArray
        ElseIf t = GetType(String) Then
            ids = New String() {CStr(data_item)}
        ElseIf t = GetType(String()) Then
            ' The stored array is returned as is, with no copy made.
            ids = data_item
        ElseIf t = GetType(Object()) Then
            ' A Nothing element makes ToString throw; the exception is caught and the result stays
            ' Nothing.
            Try
                ids = CType(data_item, Object()).Select(Function(x)
                                                            ' Elements of any type convert, for example {3, "a"}
                                                            ' gives {"3", "a"}.
                                                            Return x.ToString()
                                                        End Function).ToArray
            Catch ex As Exception

            End Try
        End If

        Return ids
    End Function
End Module
