' Converts between plain text and RTF by passing the value through a temporary RichTextBox that is
' disposed after each call; if anything throws, each method returns its input unchanged instead.
Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' This class contains methods to convert from Rich Text to Plain and vice versa    
''' </summary>
''' <remarks></remarks>
Public Class RTFConverter
    Public Shared Function ConvertToRTF(textString As String, textFont As System.Drawing.Font) As String
        Dim returnString As String = ""

        Try
            Using rtb As New RichTextBox()
                ' The font is assigned before the text so the resulting RTF is generated with it.
                rtb.Font = textFont
                rtb.Text = textString
                returnString = rtb.Rtf
            End Using
        Catch
            returnString = textString
        End Try

        Return returnString
    End Function

    Public Shared Function ConvertToPlainText(rtfString As String) As String
        Dim returnString As String = ""
        Try
            Using rtb As New RichTextBox()
                ' Input that is not valid RTF throws here, and the catch then returns the raw
                ' string.
                rtb.Rtf = rtfString
                returnString = rtb.Text
            End Using
        Catch
            returnString = rtfString
        End Try

        Return returnString
    End Function

End Class
