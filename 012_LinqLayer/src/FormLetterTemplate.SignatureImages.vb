' Produces images and values used when building form letters: a blank white signature canvas, a
' three-line text signature, a centred company letterhead, the staff signature text for a contact,
' and a database connection string. CreateLetterheadFromText and CreateSignature follow the same
' drawing steps. Each measures every line, places it, fills a white background, draws black text,
' then disposes the graphics and fonts and hands the bitmap to the caller. GetDefaultSignature
' uses an image file on disk when one exists and otherwise draws company details with
' CreateSignature.
Imports System.Drawing.Text
Imports System.IO
Imports LinqLayer.ExtensionMethods

Partial Public Class FormLetterTemplate
    ''' <summary>
    ''' Returns a white bitmap of the same 284 by 85 size as a drawn signature; the caller owns it
    ''' and must dispose it.
    ''' </summary>
    Public Shared Function CreateEmptyImage() As Drawing.Image
        Dim Scene As New Drawing.Size(284, 85)
        Dim staffSig As New Bitmap(Scene.Width, Scene.Height)

        Dim g As Graphics = Graphics.FromImage(staffSig)

        g.FillRectangle(Brushes.White, 0, 0, Scene.Width, Scene.Height)
        g.Dispose()
        Return staffSig
    End Function
    ''' <summary>
    ''' Walks every name record for the contact and the employees assigned to each one. The value
    ''' kept is the SignatureText of the last employee visited, and a name record with no employees
    ''' resets it to an empty string.
    ''' </summary>
    Public Shared Function GetStaffSignature(ContactID As Integer) As String
        Dim SignatureText As String
        Using cnManager As New ContactNameManager(ContactID)

            For Each myContact As ContactName In cnManager
                Using empManager As New EmployeeManager(myContact.AssignedEmpID)
                    If empManager.Count = 0 Then
                        SignatureText = ""
                        Continue For
                    End If

                    For Each emp As Employee In empManager
                        SignatureText = emp.SignatureText
                    Next
                End Using
            Next
        End Using
        ' Makes sure the result is never Nothing, which also covers a contact with no name
        ' records.
        If SignatureText Is Nothing Then SignatureText = ""
        Return SignatureText
    End Function


    ''' <summary>
    ''' Uses Images\DefaultSig.png under the current directory when that file exists; otherwise it
    ''' draws the company name, address and phone as a signature.
    ''' </summary>
    Private Shared Function GetDefaultSignature() As Image
        Dim mySig As Image

        Dim fi As New FileInfo(My.Computer.FileSystem.CurrentDirectory & "\Images\DefaultSig.png")
        If fi.Exists Then
            ' Image.FromFile keeps the file open for as long as the returned image lives.
            mySig = Image.FromFile(fi.FullName)
        Else
            Dim compName As String
            Dim address As String
            Dim phone As String
            Using myCompanyManager As New MyCompany()
                compName = myCompanyManager.MyCompany1.CompanyName
                address = myCompanyManager.MyCompany1.AddressLine1
                ' The second address line is appended after a comma only when it is not empty.
                If (myCompanyManager.MyCompany1.AddressLine2 <> "") Then
                    address += ", " & myCompanyManager.MyCompany1.AddressLine2
                End If
                phone = myCompanyManager.MyCompany1.VoicePhone1

            End Using

            mySig = CreateSignature(compName, address, phone)
        End If
        Return mySig
    End Function

    ''' <summary>
    ''' Builds a SQL Server connection string from registry values, with a default for any setting
    ''' that is not found. With no instance configured the data source is just the server name;
    ''' otherwise it is server\instance. It always uses SQL authentication with a user ID and
    ''' password.
    ''' </summary>
    Public Shared Function GetSQLConnectionString() As String
        Dim dataSourceString As String
        If RegistrySettings.GetRegistryValue("Instance", "") = "" Then
            dataSourceString = String.Format("Data Source={0};", RegistrySettings.GetRegistryValue("SQLServer", "LocalHost"))
        Else
            dataSourceString = String.Format("Data Source={0}\{1};", RegistrySettings.GetRegistryValue("SQLServer", "LocalHost"), RegistrySettings.GetRegistryValue("Instance", "TalsaLin"))
        End If
        Dim databaseString As String = String.Format("Initial Catalog={0};", RegistrySettings.GetRegistryValue("Database", "PelriNorPro"))
        Dim uidString As String = String.Format("User ID={0};Password={1};", RegistrySettings.GetRegistryValue("SQLUser", "sa"), RegistrySettings.GetRegistryValue("SQLPass", "YOUR_SQL_PASSWORD"))

        Return String.Format("{0}{1}{2}", dataSourceString, databaseString, uidString)

    End Function

    Public Function CreateLetterheadFromText() As Image
        ' All company fields come from the cached company record for the company linked to this
        ' template's contact.
        Dim compName As String = MyCompany.Cache(GetContactCompanyID(ContactID)).MyCompany1.CompanyName
        Dim address As String = MyCompany.Cache(GetContactCompanyID(ContactID)).MyCompany1.AddressLine1
        If Not Trim(MyCompany.Cache(GetContactCompanyID(ContactID)).MyCompany1.AddressLine2) = "" Then
            address &= ", " & MyCompany.Cache(GetContactCompanyID(ContactID)).MyCompany1.AddressLine2
        End If
        Dim cityName As String = MyCompany.Cache(GetContactCompanyID(ContactID)).MyCompany1.City
        Dim stateName As String = MyCompany.Cache(GetContactCompanyID(ContactID)).MyCompany1.State
        Dim zipCode As String = MyCompany.Cache(GetContactCompanyID(ContactID)).MyCompany1.Zip
        Dim cityStateZip As String = String.Format("{0}, {1} {2}", cityName, stateName, zipCode)
        


        ' The fonts and the graphics object are disposed at the end, but the bitmap is returned
        ' undisposed.
        Dim nameFont As New Font("Arial", 16, FontStyle.Bold)
        Dim detailFont As New Font("Arial", 12)

        Dim Scene As New Drawing.Size(640, 92)

        Dim image1 As New Bitmap(Scene.Width, Scene.Height)

        Dim g As Graphics = Graphics.FromImage(image1)


        Dim cNameSize As SizeF = g.MeasureString(compName, nameFont)
        Dim addressSize As SizeF = g.MeasureString(address, detailFont)
        Dim cityStateSize As SizeF = g.MeasureString(cityStateZip, detailFont)
        Dim cNameLoc As Point = New Point(CalculateCenterOffset(Scene.Width, cNameSize.Width), 5)
        Dim addressLoc As Point = New Point(CalculateCenterOffset(Scene.Width, addressSize.Width), cNameSize.Height + 10)
        Dim cityStateLoc As Point = New Point(CalculateCenterOffset(Scene.Width, cityStateSize.Width), cNameSize.Height + 10 + addressSize.Height + 3)

        g.FillRectangle(Brushes.White, 0, 0, Scene.Width, Scene.Height)
        g.DrawString(compName, nameFont, Brushes.Black, cNameLoc.X, cNameLoc.Y)
        g.DrawString(address, detailFont, Brushes.Black, addressLoc.X, addressLoc.Y)
        g.DrawString(cityStateZip, detailFont, Brushes.Black, cityStateLoc.X, cityStateLoc.Y)

        ' The graphics and fonts are released here, but the returned bitmap belongs to the caller.
        g.Dispose()
        nameFont.Dispose()
        detailFont.Dispose()
        Return image1
    End Function

    ''' <summary>
    ''' Returns the left edge that centres an object on the canvas. The halves are computed as
    ''' Double and rounded back to Integer: a 640 canvas and a 201-wide object give 320 − 100.5 =
    ''' 219.5, which rounds to 220. An object wider than the canvas gives a negative offset.
    ''' </summary>
    Private Shared Function CalculateCenterOffset(CanvasWidth As Integer, ObjectWidth As Integer) As Integer
        Return (CanvasWidth / 2) - (ObjectWidth / 2)
    End Function

    ''' <summary>
    ''' Draws three left-aligned lines on a white 284 by 85 bitmap, the first in bold italic, with
    ''' the same vertical spacing as the letterhead; text that runs past the bitmap edges is cut
    ''' off.
    ''' </summary>
    Private Shared Function CreateSignature(Line1 As String, Line2 As String, Line3 As String) As Image
        Dim nameFont As New Font("Arial", 14, FontStyle.Bold Or FontStyle.Italic)
        Dim detailFont As New Font("Arial", 11)

        Dim Scene As New Drawing.Size(284, 85)

        Dim staffSig As New Bitmap(Scene.Width, Scene.Height)

        Dim g As Graphics = Graphics.FromImage(staffSig)


        Dim l1Size As SizeF = g.MeasureString(Line1, nameFont)
        Dim l2Size As SizeF = g.MeasureString(Line2, detailFont)
        Dim l3Size As SizeF = g.MeasureString(Line3, detailFont)

        Dim l1Loc As Point = New Point(5, 5)
        Dim l2Loc As Point = New Point(5, l1Size.Height + 10)
        Dim l3Loc As Point = New Point(5, l1Size.Height + 10 + l2Size.Height + 3)

        g.FillRectangle(Brushes.White, 0, 0, Scene.Width, Scene.Height)
        g.DrawString(Line1, nameFont, Brushes.Black, l1Loc.X, l1Loc.Y)
        g.DrawString(Line2, detailFont, Brushes.Black, l2Loc.X, l2Loc.Y)
        g.DrawString(Line3, detailFont, Brushes.Black, l3Loc.X, l3Loc.Y)
        g.Dispose()
        nameFont.Dispose()
        detailFont.Dispose()
        Return staffSig

    End Function


End Class
