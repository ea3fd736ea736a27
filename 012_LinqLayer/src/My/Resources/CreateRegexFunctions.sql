/* CreateRegexFunctions: StripNonConformant(value, pattern) removes every character that matches the LIKE
   pattern, e.g. '%[^0-9]%' leaves the digits. */
CREATE OR ALTER FUNCTION [dbo].[StripNonConformant](@value nvarchar(max), @pattern nvarchar(100))
RETURNS nvarchar(max)
AS
BEGIN
    WHILE PATINDEX(@pattern, @value) > 0
        SET @value = STUFF(@value, PATINDEX(@pattern, @value), 1, '')
    RETURN @value
END
