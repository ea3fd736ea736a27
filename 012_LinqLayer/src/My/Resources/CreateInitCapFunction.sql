/* CreateInitCapFunction: InitCap(value) writes each word with a capital first letter and the rest small;
   a word starts after a space, a hyphen, a period or an apostrophe. */
CREATE OR ALTER FUNCTION [dbo].[InitCap](@value nvarchar(max))
RETURNS nvarchar(max)
AS
BEGIN
    DECLARE @result nvarchar(max) = LOWER(@value)
    DECLARE @position int = 1
    DECLARE @previous nvarchar(1) = ' '
    WHILE @position <= LEN(@result)
    BEGIN
        IF @previous IN (' ', '-', '.', '''')
            SET @result = STUFF(@result, @position, 1, UPPER(SUBSTRING(@result, @position, 1)))
        SET @previous = SUBSTRING(@result, @position, 1)
        SET @position = @position + 1
    END
    RETURN @result
END
GO
