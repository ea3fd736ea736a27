' Supplies a fixed set of default autotext entries for the DatabaseUpdate class as a single
' in-memory XML tree rather than as database rows. A root Entries element holds 45 Entry elements,
' and each has Key, Value, Description and Type children. The one function builds that tree from a
' Visual Basic XML literal and returns it as it stands, so callers read the defaults by walking
' the Entry elements. It shares no state with other members and needs no particular call order,
' because each call stands on its own.
Imports System.Data.Linq.SqlClient
Imports PortalServiceDataLayer

Partial Public Class DatabaseUpdate
    Implements IDisposable

#Region " Default Form Records "

    ''' <summary>
    ''' Marked with CustomFunction, with IsCustomFunction and IsVisible both set to True. The
    ''' function takes no arguments, reads no fields and writes nothing, so its result never changes
    ''' between calls. A Visual Basic XML literal is evaluated into fresh XElement objects each time
    ''' the expression runs. A caller can therefore add, edit or remove Entry elements in the
    ''' returned tree without changing what the next call returns, and concurrent callers each get
    ''' their own tree.
    ''' </summary>
    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Function GetAutotextDefaults() As XElement
        ' Every Key is stored as element text, including the ones that look like numbers, so
        ' consumers compare strings, not integers. Keys are unique even when case is ignored, but
        ' their case is mixed: "gen", "lm" and "pen" are lowercase, so an exact ordinal lookup for
        ' "Gen" finds nothing. Entries are ordered as text, ignoring case, not numerically. That
        ' is why "571" comes after "1120S", since '5' sorts after '1', and why all digit-led keys
        ' come before "Assem". Exact matching also keeps "Rev" apart from "Rev1040" and "RevX",
        ' although "Rev" is a prefix of both.
        Dim defaults As XElement = <Entries>
                                       <Entry>
                                           <Key>1040</Key>
                                           <Value>Preparation of individual tax return</Value>
                                           <Description>Individual Tax Return</Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>1041</Key>
                                           <Value>Preparation of trust return</Value>
                                           <Description>Trust return preparation</Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>1065</Key>
                                           <Value>Preparation of partnership tax return</Value>
                                           <Description>Partnership tax return preparation</Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>1120</Key>
                                           <Value>Preparation of corporate tax return</Value>
                                           <Description>Corporate tax return preparation</Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>1120S</Key>
                                           <Value>Preparation of S-corporation tax return</Value>
                                           <Description>S-corp tax return preparation</Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>571</Key>
                                           <Value>Preparation of property tax return</Value>
                                           <Description>Property tax return preparation</Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>706</Key>
                                           <Value>Preparation of estate tax return</Value>
                                           <Description>Estate tax return preparation</Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>709</Key>
                                           <Value>Preparation of gift tax return</Value>
                                           <Description>Gift tax return preparation</Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>990</Key>
                                           <Value>Preparation of non-profit tax return</Value>
                                           <Description>Non-profit tax return preparation</Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Assem</Key>
                                           <Value>Assemble tax return</Value>
                                           <Description>Assemble tax return</Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Att</Key>
                                           <Value>Attend</Value>
                                           <Description>Attend</Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Aud</Key>
                                           <Value>Audit Services</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Bkkp</Key>
                                           <Value>Bookkeeping services</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>BV</Key>
                                           <Value>Business Valuation</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>CE</Key>
                                           <Value>Continuing Education</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Comp</Key>
                                           <Value>Compilation Services</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Conf</Key>
                                           <Value>Conference with</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Cons</Key>
                                           <Value>Consulting Services</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>EF</Key>
                                           <Value>E-File tax return</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>gen</Key>
                                           <Value>General Admin</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Lit</Key>
                                           <Value>Litigation support</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>lm</Key>
                                           <Value>Left message</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Mem</Key>
                                           <Value>prepare memo to</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>pen</Key>
                                           <Value>Pension plan services</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>PF</Key>
                                           <Value>Tax return processing fee</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>PR</Key>
                                           <Value>Preparation of payroll tax returns</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>PU</Key>
                                           <Value>Pickup</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>RC</Key>
                                           <Value>Review correspondence</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Res</Key>
                                           <Value>Research regarding</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Rev</Key>
                                           <Value>Review</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Rev1040</Key>
                                           <Value>Review of individual tax return</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Rev1041</Key>
                                           <Value>Review of trust return</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Rev1065</Key>
                                           <Value>Review of partnership tax return</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Rev1099</Key>
                                           <Value>Review of 1099's</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Rev1120</Key>
                                           <Value>Review of corporate income tax return</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Rev1120S</Key>
                                           <Value>Reiew S-corporation tax return</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Rev706</Key>
                                           <Value>Review of estate tax return</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Rev709</Key>
                                           <Value>Review of gift tax return</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>Rev990</Key>
                                           <Value>Review of non-profit tax return</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>RevX</Key>
                                           <Value>Review of amended tax return</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>RS</Key>
                                           <Value>Review and sign return</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>RV</Key>
                                           <Value>Review services</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>SCT</Key>
                                           <Value>Scan tax information received from client</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>TC</Key>
                                           <Value>Telephone call with</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                       <Entry>
                                           <Key>X</Key>
                                           <Value>Preparation of amended tax return</Value>
                                           <Description></Description>
                                           <Type>0</Type>
                                       </Entry>
                                   </Entries>
        ' Every Entry carries all four children, so reading entry.<Description>.Value or
        ' entry.<Type>.Value on any entry does not meet a missing element. Only the first eleven
        ' entries, from "1040" through "Att", have Description text. The other 34 hold an empty
        ' element whose Value is an empty string, not Nothing, so code that treats Nothing as "no
        ' description" will see a blank instead. Type is the text "0" in every entry. A caller
        ' needs a conversion such as CInt(entry.<Type>.Value), which gives 0 for all 45, before
        ' using it as a number.
        Return defaults
    End Function

#End Region

End Class
