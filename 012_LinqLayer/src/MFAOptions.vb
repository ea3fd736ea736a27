''' <summary>
''' Builds the fixed set of verification options. It converts between a pipe-delimited string of
''' option ids and option objects, and picks a verification challenge for a contact. GetMFASelected
''' parses the stored id string with StringToList. It then reads each option's contact property by
''' reflection through GetValueFromProperty and returns the first option that yields data.
''' ListToString reverses StringToList, so a saved string comes back as the same options in the same
''' order. The order of ids in the saved string sets their priority, not the order of ListAll.
''' </summary>
Public Class MFAOptions

    ''' <summary>
    ''' Builds a new list on every call, so callers may change it freely. The custom descriptions
    ''' are read from Utility.GetCustomFieldName at call time. Each PropertyName must match a public
    ''' instance property of Contact, or that option never yields a value.
    ''' </summary>
    Public Shared Function ListAll() As List(Of MFAOptionModel)
        Return New List(Of MFAOptionModel) From {
            New MFAOptionModel With {.Id = "textMessage", .PropertyName = "MobilePhone", .Description = "Text Message"},
            New MFAOptionModel With {.Id = "dob", .PropertyName = "DOB", .Description = "DOB"},
            New MFAOptionModel With {.Id = "last4ssn", .PropertyName = "SocialSecurityNum", .Description = "Last 4 of SSN"},
            New MFAOptionModel With {.Id = "addressLine1", .PropertyName = "AddressLine1", .Description = "Address Line 1"},
            New MFAOptionModel With {.Id = "accountNumber", .PropertyName = "AccountNumber", .Description = "Account Number"},
            New MFAOptionModel With {.Id = "city", .PropertyName = "City", .Description = "City"},
            New MFAOptionModel With {.Id = "zip", .PropertyName = "ZipCode", .Description = "Zip"},
            New MFAOptionModel With {.Id = "custom1", .PropertyName = "Custom1", .Description = Utility.GetCustomFieldName(1)},
            New MFAOptionModel With {.Id = "custom2", .PropertyName = "Custom2", .Description = Utility.GetCustomFieldName(2)},
            New MFAOptionModel With {.Id = "custom3", .PropertyName = "Custom3", .Description = Utility.GetCustomFieldName(3)},
            New MFAOptionModel With {.Id = "custom4", .PropertyName = "Custom4", .Description = Utility.GetCustomFieldName(4)},
            New MFAOptionModel With {.Id = "custom5", .PropertyName = "Custom5", .Description = Utility.GetCustomFieldName(5)}
        }
    End Function

    ''' <summary>
    ''' Returns the first selected option, in string order, whose contact value is non-empty.
    ''' Returns Nothing when no option qualifies, including for an empty option string.
    ''' </summary>
    Public Shared Function GetMFASelected(ByVal mfaOptions As String,
                                          ByVal contact As Contact) As MFASelectedModel


        Dim selOptions As List(Of MFAOptionModel) = StringToList(mfaOptions)

        For Each m As MFAOptionModel In selOptions
            ' StringToList puts Nothing in the list for an id that ListAll does not contain, so
            ' unknown ids are skipped here.
            If m Is Nothing Then Continue For
            Dim s As String = GetValueFromProperty(m.PropertyName, contact)
            If s.IsNullOrEmpty = False Then
                ' A text-message result sets only MobilePhone and leaves Question and Answer
                ' unset.
                If m.Id = "textMessage" Then
                    Return New MFASelectedModel With {
                        .MobilePhone = Utility.StripNumber(s)
                    }
                Else
                    If m.Id = "last4ssn" Then
                        s = Utility.StripNumber(s)
                        ' A value shorter than four characters returns nothing here, and the loop
                        ' moves on to the next option. For example, a stripped value of 123456789
                        ' gives the answer 6789.
                        If s.Length >= 4 Then
                            s = s.Substring(s.Length - 4)
                            Return New MFASelectedModel With {
                                .Question = m.Description,
                                .Answer = s
                            }
                        End If
                    Else
                        Return New MFASelectedModel With {
                            .Question = m.Description,
                            .Answer = s
                        }


                    End If
                End If
            End If
        Next


        Return Nothing

    End Function

    ''' <summary>
    ''' Returns an empty string when the property does not exist, its value is Nothing, or it is a
    ''' date equal to Utility.NullDate. Other dates use the current culture's short date format.
    ''' </summary>
    Private Shared Function GetValueFromProperty(ByVal PropertyName As String,
                                                 ByVal Contact As Contact) As String
        Dim ans As String = ""
        Dim pInfo As System.Reflection.PropertyInfo
        Dim cVal

        pInfo = Contact.GetType.GetProperty(PropertyName, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public)
        cVal = pInfo?.GetValue(Contact)
        If cVal IsNot Nothing Then
            If TypeOf (cVal) Is Date Then
                If cVal <> Utility.NullDate Then
                    ans = cVal.ToShortDateString
                End If
            Else
                ans = cVal.ToString
            End If
        End If

        Return ans

    End Function

    Public Shared Function StringToList(ByVal str As String) As List(Of MFAOptionModel)
        Dim ans As New List(Of MFAOptionModel)
        If str.IsNullOrEmpty = False Then
            Dim ids() As String = str.Split("|"c)
            Dim allList As List(Of MFAOptionModel) = ListAll()
            For Each id As String In ids
                If id.IsNullOrEmpty = False Then
                    ' FirstOrDefault yields Nothing for an id with no match, so the list keeps one
                    ' entry per id. Duplicate ids give duplicate entries.
                    ans.Add(allList.FindAll(Function(x) x.Id = id).FirstOrDefault)
                End If
            Next

        End If
        Return ans
    End Function

    ''' <summary>
    ''' Joins ids with a pipe and no trailing separator, e.g. textMessage and zip become
    ''' textMessage|zip. An empty list gives an empty string.
    ''' </summary>
    Public Shared Function ListToString(ByVal lst As List(Of MFAOptionModel)) As String
        Dim ans As String = ""

        For Each l As MFAOptionModel In lst
            If ans.IsNullOrEmpty Then
                ans = l.Id
            Else
                ans += $"|{l.Id}"
            End If
        Next

        Return ans
    End Function

End Class


Public Class MFAOptionModel
    Public Property Description As String
    Public Property Id As String
    Public Property PropertyName As String
End Class

Public Class MFASelectedModel
    Public Property Question As String
    Public Property Answer As String
    Public Property MobilePhone As String
End Class
