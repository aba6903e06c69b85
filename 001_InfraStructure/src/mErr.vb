' Shared helpers with message icon ids, a language flag and one ADODB connection, plus functions
' that replace the first match of a substring and turn database nulls into an empty string or
' zero.
Option Strict Off
Option Explicit On
Module mErr
	' Icon Ids
	Public Const MSG_NO_PIC As Short = 1
	Public Const MSG_QUESTION As Short = 2
	Public Const MSG_EXCLAMATION As Short = 3
	Public Const MSG_CRITICAL As Short = 4
	Public Const MSG_INFORMATION As Short = 5

	Public LANGUAGE As Integer   ''Language 1 - English , 2 - Bangla 

    Public Cn As New ADODB.Connection

    ''' <summary>
    ''' The non-zero members match the Win32 standard icon resource ids.
    ''' </summary>
    Public Enum CMBStandardIconEnum
		IDI_NONE = 0 'No picture (overloaded)
		IDI_ASTERISK = 32516
		IDI_EXCLAMATION = 32515
		IDI_HAND = 32513
		IDI_QUESTION = 32514
	End Enum

    ''' <summary>
    ''' Only the first match is replaced, and the result is also written back into MString because
    ''' it is passed ByRef.
    ''' </summary>
    Public Function ReplaceString(ByRef MString As Object, ByRef SString As Object, ByRef RString As String) As String
        Dim intChrPos As Short
        Dim LeftStr As String
        Dim MidStr As String
        Dim RightStr As String
        Dim FinalStr As String
        Dim NewSearchPos As Short

        'Search for the string
        intChrPos = InStr(1, MString, SString)

        'Check if string was found
        If intChrPos = 0 Then
            ReplaceString = MString
            Exit Function
        End If
        LeftStr = Left(MString, intChrPos - 1)
        MidStr = Left(MString, intChrPos - 1 + Len(SString))

        'Check to see if there are any more instances of the search string
        NewSearchPos = Len(MString) - Len(MidStr)

        If NewSearchPos > 0 Then
            RightStr = Right(MString, NewSearchPos)
        Else
            RightStr = ""
        End If

        FinalStr = LeftStr & RString & RightStr
        MString = FinalStr
        ReplaceString = FinalStr
    End Function
	
	Public Function HandleNullVar(ByRef StrVar As Object) As String
		
		If IsDBNull(StrVar) = True Then
			HandleNullVar = ""
		Else
			HandleNullVar = Trim(CStr(StrVar))
		End If
		
	End Function
    ''' <summary>
    ''' Non-null values are returned unchanged, with no trimming or numeric conversion.
    ''' </summary>
    Public Function HandleNullNum(ByRef StrVar As Object)

        If IsDBNull(StrVar) = True Then
            HandleNullNum = 0
        Else
            HandleNullNum = StrVar
        End If

    End Function
End Module
