' Stores a BackgroundImage value for each of a fixed list of holidays in the valtblHolidays table,
' with one Utility.SetImageInDatabase call per holiday. Every call names the same table and column
' and picks its row with a where-style filter on fldHolidayName. The calls do not depend on each
' other's results.
Partial Public Class DatabaseUpdate

#Region " Holidays "
    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Public Sub InsertHolidayImages()
        ' Each call builds a new Bitmap and a filter string; the interpolated part is a constant,
        ' so every filter's text is fixed.
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Christmas"}'")
        ' The doubled apostrophe escapes a quote inside the single-quoted literal, so the filter
        ' reads fldHolidayName = 'New Year''s Day' and matches New Year's Day. A single apostrophe
        ' would end the literal after "Year" and leave the rest outside the quotes.
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"New Year''s Day"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Independence Day"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Veteran''s Day"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Washington''s Birthday"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Memorial Day"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Labor Day"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Columbus Day"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Thanksgiving"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Father''s Day"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Mother''s Day"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Lincoln''s Birthday"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Valentine''s Day"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"President''s Day"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"St. Patrick''s Day"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Easter"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Good Friday"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Flag Day"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Halloween"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Rosh Hashanah"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Yom Kippur"}'")
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Chanukkah"}'")
        ' The same escaping applies mid-word: 'Tu B''Shevat' matches Tu B'Shevat.
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Tu B''Shevat"}'")
        ' The parentheses sit inside the quotes, so they are part of the matched name rather than
        ' grouping in the filter.
        Utility.SetImageInDatabase(New Bitmap(0, 0), "valtblHolidays", "BackgroundImage", $"fldHolidayName = '{"Pesach (Passover)"}'")
    End Sub
#End Region


End Class
