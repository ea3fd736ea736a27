' Builds and searches a phone-number index in the CallerIndex table so that an incoming number can
' be matched back to a contact. RebuildCallerIndex empties the table, then reads tblContacts,
' tblFamilyInfo and tblAltContacts in turn. For each source row it inserts one row per number of
' at least seven characters, tagged with the integer value of NumberType. Lookup reduces a
' caller's number to its digits and returns a CallerIDRec for each indexed phone that ends with
' those digits. Both methods depend on the enum's integer values, so the stored Type column and
' the enum must stay in step.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Public Class ContactCallerIndex
    ''' <summary>
    ''' Members have no explicit values, so they are numbered from 0 in declaration order, from
    ''' HomePhone 0 to Pager 12, and those integers are what the index stores. Reordering or
    ''' inserting members changes the meaning of existing rows. Descriptions are not unique:
    ''' ExtraPhone1 and ExtraPhone2 share one, as do MainPhone and MobilePhone, so only the integer
    ''' tells them apart.
    ''' </summary>
    Public Enum NumberType
        <Description("Home")>
        HomePhone
        <Description("Work")>
        WorkPhone
        <Description("Customer Service")>
        CustomerService
        <Description("Extra Phone")>
        ExtraPhone1
        <Description("Extra Phone")>
        ExtraPhone2
        <Description("Mobile")>
        MainPhone
        <Description("International")>
        InternationalPhone
        <Description("Mobile")>
        MobilePhone
        <Description("Tech Support")>
        TechSupport
        <Description("Sales")>
        Sales
        <Description("Bank Phone")>
        ContactBank
        <Description("Fax")>
        FaxPhone
        <Description("Pager")>
        Pager
    End Enum

    ''' <summary>
    ''' Regenerates the whole index rather than updating it, so nothing is kept between runs. Each
    ''' qualifying number becomes its own row through a separate RunSQL call.
    ''' </summary>
    Public Shared Sub RebuildCallerIndex()
        ' Emptying the table first keeps repeated rebuilds from piling up duplicate rows.
        Utility.RunSQL("TRUNCATE TABLE [dbo].[CallerIndex]")

        ' Rows from tblContacts have no alt-contact or family source, so both of those columns are
        ' written as -1.
        Dim sqlTmpl As String = "INSERT INTO [dbo].[CallerIndex] (ContactID, AltContactID, FamilyInfoID, [Type], Phone) VALUES ({0}, -1, -1, {1}, '{2}')"
        ' Each phone column goes through StripNonConformant with a non-digit pattern, and ISNULL
        ' turns a null result into an empty string, so the Len checks below always receive a
        ' string.
        Using dt As DataTable = Utility.DTable("SELECT fldContactID, ISNULL([dbo].[StripNonConformant](fldHomePhone, '%[^0-9]%'), '') AS fldHomePhone, ISNULL([dbo].[StripNonConformant](fldWorkPhone, '%[^0-9]%'), '') AS fldWorkPhone, ISNULL([dbo].[StripNonConformant](fldCustServPhone, '%[^0-9]%'), '') AS fldCustServPhone, ISNULL([dbo].[StripNonConformant](fldExtraPhone1, '%[^0-9]%'), '') AS fldExtraPhone1, ISNULL([dbo].[StripNonConformant](fldExtraPhone2, '%[^0-9]%'), '') AS fldExtraPhone2, ISNULL([dbo].[StripNonConformant](fldMainPhone, '%[^0-9]%'), '') AS fldMainPhone, ISNULL([dbo].[StripNonConformant](fldIntPhone, '%[^0-9]%'), '') AS fldIntPhone, ISNULL([dbo].[StripNonConformant](fldMobilePhone, '%[^0-9]%'), '') AS fldMobilePhone, ISNULL([dbo].[StripNonConformant](fldTechSupportPhone, '%[^0-9]%'), '') AS fldTechSupportPhone, ISNULL([dbo].[StripNonConformant](fldSalesPhone, '%[^0-9]%'), '') AS fldSalesPhone, ISNULL([dbo].[StripNonConformant](fldContactBankPhone, '%[^0-9]%'), '') AS fldContactBankPhone, ISNULL([dbo].[StripNonConformant](fldFaxPhone, '%[^0-9]%'), '') AS fldFaxPhone FROM [dbo].[tblContacts]")
            For Each dr As DataRow In dt.Rows
                Dim cid As Integer = CInt(dr("fldContactID"))

                ' A number is indexed only when its cleaned length is at least 7. For example,
                ' contact 42 with home phone 5551234 and an empty work phone yields the single row
                ' (42, -1, -1, 0, '5551234').
                If Len(dr("fldHomePhone")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, CInt(NumberType.HomePhone), dr("fldHomePhone")))
                If Len(dr("fldWorkPhone")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, CInt(NumberType.WorkPhone), dr("fldWorkPhone")))
                If Len(dr("fldCustServPhone")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, CInt(NumberType.CustomerService), dr("fldCustServPhone")))
                If Len(dr("fldExtraPhone1")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, CInt(NumberType.ExtraPhone1), dr("fldExtraPhone1")))
                If Len(dr("fldExtraPhone2")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, CInt(NumberType.ExtraPhone2), dr("fldExtraPhone2")))
                If Len(dr("fldMainPhone")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, CInt(NumberType.MainPhone), dr("fldMainPhone")))
                If Len(dr("fldIntPhone")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, CInt(NumberType.InternationalPhone), dr("fldIntPhone")))
                If Len(dr("fldMobilePhone")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, CInt(NumberType.MobilePhone), dr("fldMobilePhone")))
                If Len(dr("fldTechSupportPhone")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, CInt(NumberType.TechSupport), dr("fldTechSupportPhone")))
                If Len(dr("fldSalesPhone")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, CInt(NumberType.Sales), dr("fldSalesPhone")))
                If Len(dr("fldContactBankPhone")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, CInt(NumberType.ContactBank), dr("fldContactBankPhone")))
                If Len(dr("fldFaxPhone")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, CInt(NumberType.FaxPhone), dr("fldFaxPhone")))
            Next
        End Using

        ' Family rows keep the owning ContactID and store their own fldFamilyInfoID, with
        ' AltContactID set to -1.
        sqlTmpl = "INSERT INTO [dbo].[CallerIndex] (ContactID, AltContactID, FamilyInfoID, [Type], Phone) VALUES ({0}, -1, {1}, {2}, '{3}')"
        Using dt As DataTable = Utility.DTable("SELECT fldContactID, fldFamilyInfoID, ISNULL([dbo].[StripNonConformant](fldHomePhone, '%[^0-9]%'), '') AS fldHomePhone, ISNULL([dbo].[StripNonConformant](fldWorkPhone, '%[^0-9]%'), '') AS fldWorkPhone, ISNULL([dbo].[StripNonConformant](fldFaxNumber, '%[^0-9]%'), '') AS fldFaxNumber, ISNULL([dbo].[StripNonConformant](fldMobileNumber, '%[^0-9]%'), '') AS fldMobileNumber, ISNULL([dbo].[StripNonConformant](fldPagerNumber, '%[^0-9]%'), '') AS fldPagerNumber FROM [dbo].[tblFamilyInfo]")
            For Each dr As DataRow In dt.Rows
                Dim cid As Integer = CInt(dr("fldContactID")), fiid As Integer = CInt(dr("fldFamilyInfoID"))

                If Len(dr("fldHomePhone")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, fiid, CInt(NumberType.HomePhone), dr("fldHomePhone")))
                If Len(dr("fldWorkPhone")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, fiid, CInt(NumberType.WorkPhone), dr("fldWorkPhone")))
                ' The family table has only five phone columns, and they are mapped onto the
                ' shared HomePhone, WorkPhone, FaxPhone, MobilePhone and Pager codes.
                If Len(dr("fldFaxNumber")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, fiid, CInt(NumberType.FaxPhone), dr("fldFaxNumber")))
                If Len(dr("fldMobileNumber")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, fiid, CInt(NumberType.MobilePhone), dr("fldMobileNumber")))
                If Len(dr("fldPagerNumber")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, fiid, CInt(NumberType.Pager), dr("fldPagerNumber")))
            Next
        End Using

        ' Rows from tblAltContacts fill AltContactID and set FamilyInfoID to -1, so the pattern of
        ' -1 values shows which table an index row came from.
        sqlTmpl = "INSERT INTO [dbo].[CallerIndex] (ContactID, AltContactID, FamilyInfoID, [Type], Phone) VALUES ({0}, {1}, -1, {2}, '{3}')"
        Using dt As DataTable = Utility.DTable("SELECT fldContactID, fldAltContactID, ISNULL([dbo].[StripNonConformant](fldHomePhone, '%[^0-9]%'), '') AS fldHomePhone, ISNULL([dbo].[StripNonConformant](fldWorkPhone, '%[^0-9]%'), '') AS fldWorkPhone, ISNULL([dbo].[StripNonConformant](fldFax, '%[^0-9]%'), '') AS fldFax, ISNULL([dbo].[StripNonConformant](fldMobile, '%[^0-9]%'), '') AS fldMobile, ISNULL([dbo].[StripNonConformant](fldPager, '%[^0-9]%'), '') AS fldPager FROM [dbo].[tblAltContacts]")
            For Each dr As DataRow In dt.Rows
                Dim cid As Integer = CInt(dr("fldContactID")), acid As Integer = CInt(dr("fldAltContactID"))

                If Len(dr("fldHomePhone")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, acid, CInt(NumberType.HomePhone), dr("fldHomePhone")))
                If Len(dr("fldWorkPhone")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, acid, CInt(NumberType.WorkPhone), dr("fldWorkPhone")))
                If Len(dr("fldFax")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, acid, CInt(NumberType.FaxPhone), dr("fldFax")))
                If Len(dr("fldMobile")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, acid, CInt(NumberType.MobilePhone), dr("fldMobile")))
                If Len(dr("fldPager")) >= 7 Then Utility.RunSQL(String.Format(sqlTmpl, cid, acid, CInt(NumberType.Pager), dr("fldPager")))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Keeps only the characters for which Char.IsDigit is true, so "(555) 123-4567" becomes
    ''' "5551234567". An input with no digits returns an empty string.
    ''' </summary>
    Private Shared Function ExtractDigits(ByVal str As String) As String
        Dim result As New System.Text.StringBuilder

        For Each c As Char In str
            If Char.IsDigit(c) Then result.Append(c)
        Next
        Return result.ToString
    End Function

    ''' <summary>
    ''' Returns an empty array, not Nothing, when the input has fewer than 7 digits or nothing
    ''' matches. The result can hold several records for the same contact.
    ''' </summary>
    Public Shared Function Lookup(ByVal number As String) As CallerIDRec()
        Dim result As New List(Of CallerIDRec), plainNumber As String = ExtractDigits(number)

        If plainNumber.Length >= 7 Then
            ' The LIKE query only narrows the candidates to stored numbers that contain the digits
            ' anywhere. The EndsWith test below then keeps just those that end with them.
            Using dtCallers As DataTable = Utility.DTable(String.Format("SELECT * FROM [dbo].[CallerIndex] WHERE Phone LIKE '%{0}%'", plainNumber))
                For index As Integer = 0 To dtCallers.Rows.Count - 1
                    Dim ci As DataRow, phone As String

                    ci = dtCallers.Rows(index)
                    phone = CStr(ci("Phone"))

                    ' Suffix matching lets a shorter input match a longer stored number: input
                    ' 5551234567 matches stored 15551234567, while stored 55512345670 contains it
                    ' but is dropped.
                    If phone = plainNumber OrElse phone.EndsWith(plainNumber) Then
                        Dim cid As New CallerIDRec

                        cid.ContactID = CInt(ci("ContactID"))
                        cid.AltContactID = CInt(ci("AltContactID"))
                        cid.FamilyInfoID = CInt(ci("FamilyInfoID"))
                        ' Type is cast back to NumberType, which relies on the same
                        ' declaration-order integers that RebuildCallerIndex wrote.
                        cid.PhoneNumberType = CType(CInt(ci("Type")), NumberType)
                        cid.PhoneNumber = phone
                        result.Add(cid)
                    End If
                Next
            End Using
        End If

        Return result.ToArray()
    End Function
End Class
