Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml

''' <summary>
''' Provides a single point of indexing, write, reading, and deserializing OTP Serialized XML objects.
''' </summary>
Public Module OtpXMLSerializer
    ''' <summary>
    ''' Guards the file methods, so only one file read or write runs at a time across all paths.
    ''' </summary>
    Private IOLock As New Object
    ''' <summary>
    ''' One serializer is kept per type. The Types passed on the first call for a type are the ones
    ''' kept; later calls reuse that serializer and ignore their own Types. Caching matters because
    ''' the constructor taking extra types builds a new generated assembly on every call.
    ''' </summary>
    Private XmlSerializerDicitonary As New Dictionary(Of Type, Serialization.XmlSerializer)

    ''' <summary>
    ''' Saves an object to the specified XML file path in a thread safe manner.
    ''' </summary>
    ''' <param name="obj">The object to be serialized</param>
    ''' <param name="path">A fully qualified file path at which to save the object.</param>
    ''' <param name="Types">Pass in a list of valid subclasses or params types the program may need to save. 
    ''' Serialization will succeed without this being passed, however, it saves time when re-reading objects that are complex.</param>
    ''' <remarks></remarks>
    Public Sub SaveXml(ByVal obj As Object, ByVal path As String, Optional ByVal Types As Type() = Nothing)

        SyncLock IOLock
            ' FileMode.Create replaces an existing file.
            Using fs As New FileStream(path,
            FileMode.Create)
                ' The writer is disposed before the stream, which flushes the XML into the file.
                Using w = GetXMLWriter(fs)
                    Dim ObjSerializer As Serialization.XmlSerializer
                    Dim objtype = obj.GetType
                    If XmlSerializerDicitonary.ContainsKey(objtype) Then
                        ObjSerializer = XmlSerializerDicitonary(objtype)
                    Else
                        If Types Is Nothing Then
                            ObjSerializer = New Serialization.XmlSerializer(objtype) 'A new contract is created
                        Else
                            ObjSerializer = New Serialization.XmlSerializer(objtype, Types)
                        End If
                        XmlSerializerDicitonary.Add(objtype, ObjSerializer)
                    End If
                    ObjSerializer.Serialize(w, obj)
                End Using
            End Using
        End SyncLock
    End Sub
    ''' <summary>
    ''' Loads an object from the specified path in a thread safe manner.
    ''' </summary>
    ''' <param name="Path">A fully qualified path from which to load the file.</param>
    ''' <param name="Types">Pass in a list of valid subclasses or params types the program may need to save. 
    ''' Deserialization will succeed without this being passed if the Object is serialized with them, however, it saves time when re-writing objects.</param>
    ''' <remarks></remarks>
    Public Function LoadXml(Of T)(ByVal Path As String, Optional ByVal Types As Type() = Nothing) As T


        SyncLock IOLock
            ' FileMode.Open throws if the file does not exist.
            Using fs As New FileStream(Path, FileMode.Open)
                Using Reader As New StreamReader(fs)
                    Dim ObjSerializer As Serialization.XmlSerializer
                    Dim objtype = GetType(T)
                    If XmlSerializerDicitonary.ContainsKey(objtype) Then
                        ObjSerializer = XmlSerializerDicitonary(objtype)
                    Else
                        If Types Is Nothing Then
                            ObjSerializer = New Serialization.XmlSerializer(objtype) 'A new contract is created
                        Else
                            ObjSerializer = New Serialization.XmlSerializer(objtype, Types)
                        End If
                        XmlSerializerDicitonary.Add(objtype, ObjSerializer)
                    End If
                    Return ObjSerializer.Deserialize(Reader)

                End Using
            End Using

        End SyncLock

    End Function


    ''' <summary>
    ''' Create a string of XML
    ''' </summary>
    ''' <param name="obj">The object to be serialized into an XML Format</param>
    ''' <returns>The XML String</returns>
    ''' <remarks>Works across Networks and DMZs etc, only string type data is lost</remarks>
    Public Function ToXMLString(ByVal obj As Object) As String
        Using mstream As New MemoryStream
            Using w = GetXMLWriter(mstream)
                Dim ns As New Serialization.XmlSerializerNamespaces()
                ' Mapping the empty prefix to no namespace keeps the xsi and xsd namespace
                ' declarations off the root element.
                ns.Add("", "")

                Dim ObjSerializer As Serialization.XmlSerializer
                Dim objtype = obj.GetType
                SyncLock IOLock
                    If XmlSerializerDicitonary.ContainsKey(objtype) Then
                        ObjSerializer = XmlSerializerDicitonary(objtype)
                    Else
                        ObjSerializer = New Serialization.XmlSerializer(objtype) 'A new contract is created
                        XmlSerializerDicitonary.Add(objtype, ObjSerializer)
                    End If
                End SyncLock
                ObjSerializer.Serialize(w, obj, ns)
            End Using
            ' The writer has been disposed by this point, so all XML is flushed and ToArray reads
            ' the full buffer.
            Return System.Text.Encoding.UTF8.GetString(mstream.ToArray) 'ascii may encounter the odd special char.
        End Using

    End Function

    ''' <summary>
    ''' Create an object from a string of xml
    ''' </summary>
    ''' <typeparam name="T">The object type of the XML string</typeparam>
    ''' <param name="xmlString">The string to convert to the object</param>
    ''' <returns>The deserialized object</returns>
    ''' <remarks>Works across Networks and DMZs etc, and protects against string corruption</remarks>
    Public Function FromXMLString(Of T)(ByVal xmlString As String) As T

        Dim ObjSerializer As Serialization.XmlSerializer
        Dim objtype = GetType(T)
        SyncLock IOLock
            If XmlSerializerDicitonary.ContainsKey(objtype) Then
                ObjSerializer = XmlSerializerDicitonary(objtype)
            Else
                ' Shares the cache with the file methods, so a type first used by SaveXml or LoadXml
                ' with extra Types keeps them here.
                ObjSerializer = New Serialization.XmlSerializer(objtype) 'A new contract is created
                XmlSerializerDicitonary.Add(objtype, ObjSerializer)
            End If
        End SyncLock
        Using Reader As New StringReader(xmlString)
            Return ObjSerializer.Deserialize(Reader)

        End Using
    End Function
    Private Function GetXMLWriter(ByVal output As System.IO.Stream, Optional StandAlone As Boolean = True) As XmlWriter
        ' UTF-8 without a byte order mark, with indented output.
        Dim Settings As XmlWriterSettings = New XmlWriterSettings With {.Encoding = New UTF8Encoding(False),
        .Indent = True}
        Dim writer As XmlWriter = XmlWriter.Create(output, Settings)
        ' Writes the XML declaration, with standalone="yes" by default.
        writer.WriteStartDocument(StandAlone)
        Return writer
    End Function
End Module
