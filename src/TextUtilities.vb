Imports System.IO
Imports System.IO.Directory
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.GraphicsInterface


Module TextUtilities

    'static parameters ...
    Public ReadOnly Property ThisDrawing() As ZWCAD.ZcadDocument
        Get
            Return ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.ZcadDocument
        End Get
    End Property

    ''' <summary>
    ''' Splits Text at Char1 and drops empty fields, so "a,,b," gives {"a","b"}. With no Char1 at
    ''' all the result is one element holding Text. Only one character is skipped after each match,
    ''' so Char1 is expected to be a single character.
    ''' </summary>
    Function GetSubStrings(ByRef Text As String, ByRef Char1 As String) As String()

        'inspact text and set it in a string array
        '*******************************************************************************************
        'set variables
        Dim Done As Boolean
        Dim InspCount As Integer
        Dim Slist(0) As String
        Dim PCounter As Short
        Dim PRemainder As String
        '-------------------------------------------------------------------------------------------
        Slist(0) = Text
        '-------------------------------------------------------------------------------------------
        InspCount = InStr(Text, Char1)
        '-------------------------------------------------------------------------------------------
        If InspCount = 0 Then
            'Exit with only one element ...
            ReDim Slist(0)
            Slist(0) = Text
            GetSubStrings = Slist
            Exit Function
        End If
        '--
        PCounter = 0
        PRemainder = Text
        Done = False
        ' The loop ends when no separator is left or the remainder is used up, so a trailing
        ' separator adds no empty element.
        Do Until Done = True
            '--
            'get the index of char 1 ( /r/ )
            '--
            InspCount = InStr(PRemainder, Char1)
            '--
            If InspCount = 0 Then 'there are not more
                Done = True
                '--
                If PRemainder <> "" Then
                    '--
                    'save the last element in the array
                    '--
                    If PCounter > 0 Then ReDim Preserve Slist(UBound(Slist) + 1)
                    Slist(UBound(Slist)) = PRemainder
                    '--exit do all loops are done
                    '--
                    PRemainder = Mid(PRemainder, InspCount + 1)
                    '--
                End If
                '--
            Else
                ' A separator at the start of the remaining text is dropped without storing an
                ' element. This is why consecutive separators give no empty fields.
                If InspCount = 1 Then
                    '--
                    'remove the first char 1 ( /r/ )
                    '--
                    PRemainder = Mid(PRemainder, 2)
                    '--
                Else
                    '--
                    'in the first loop set the first element in the array
                    '--
                    If PCounter = 0 Then
                        ' PCounter counts the fields stored, so the first field discards the seed
                        ' copy of Text held in Slist(0), even after leading separators. Later
                        ' fields grow the array by one.
                        ReDim Slist(0)
                    Else
                        ReDim Preserve Slist(UBound(Slist) + 1)
                    End If
                    '--
                    Slist(UBound(Slist)) = Left(PRemainder, InspCount - 1)
                    PCounter = PCounter + 1
                    '--
                    'remove the element till char 1 (/r/)
                    '--
                    PRemainder = Mid(PRemainder, InspCount + 1)
                    '--
                End If
                '---------------------------------------------------------------------------
            End If
            '--
            If PRemainder = "" Then
                '--
                'all elements where put in array
                '--
                Done = True
            End If
            '--
        Loop
        '-------------------------------------------------------------------------------------------
        'Set the function value
        GetSubStrings = Slist
        '*******************************************************************************************

    End Function

    Function UserFormat(ByVal num As Double, ByRef dec As Short) As String

        '--
        'format the number in the desired decimal points
        '*******************************************************************************************
        'set variables
        Dim Snum As String
        '-------------------------------------------------------------------------------------------
        Snum = ThisDrawing.Utility.RealToString(num, ZWCAD.ZcUnits.zcDecimal, dec)
        '-------------------------------------------------------------------------------------------

        Return Snum

    End Function

    ''' <summary>
    ''' Snum is ByVal, so the caller's string is not changed. Only the first comma becomes a point.
    ''' Val reads the leading number with a point as separator whatever the culture: "1,5" gives
    ''' 1.5, "1.234,5" gives 1.234, and text with no leading number gives 0.
    ''' </summary>
    Function Atof(Snum As String) As Double
        '--
        'change format use . or , instead wrong number format
        '*******************************************************************************************
        'set variables
        Dim inspt As Short
        '-------------------------------------------------------------------------------------------
        'get variables
        inspt = InStr(Snum, ",")
        If inspt <> 0 Then Mid(Snum, inspt, 1) = "."
        Atof = Val(Snum)
        '*******************************************************************************************
    End Function

    ''' <summary>
    ''' One decimal is tried first. When that text ends in 0, as "2.0" does for 2.04, it is redone
    ''' with no decimals, giving "2". A value of 2.5 stays "2.5".
    ''' </summary>
    Function TrailZero(ByVal num) As String

        'trailzero truncate the trailing zero in numbers but not in the case of x.0
        'WARNING if the output have a problem of decimals in other directory
        'example from Germany a,b go to USa a.b
        '*******************************************************************************************
        'set variables
        Dim Sout As String
        '-------------------------------------------------------------------------------------------
        Sout = ThisDrawing.Utility.RealToString(num, ZWCAD.ZcUnits.zcDecimal, 1)
        '--
        If Right(Sout, 1) = "0" Then
            '--'truncate trailing zeros not in the case of 1.0
            Sout = ThisDrawing.Utility.RealToString(num, ZWCAD.ZcUnits.zcDecimal, 0)
        End If
        '--------------
        TrailZero = Sout
        '*******************************************************************************************
    End Function

    Function TrailManyZero(ByVal Num As Object, ByVal Dec As Integer) As String

        'trailzero truncate the trailing zero in numbers but not in the case of x.0
        'WARNING if the output have a problem of decimals in other directory
        'example from Germany a,b go to USa a.b
        '*******************************************************************************************
        'set variables
        Dim SOut As String
        Dim Done As Boolean
        '-------------------------------------------------------------------------------------------
        'set variables
        SOut = ThisDrawing.Utility.RealToString(Num, ZWCAD.ZcUnits.zcDecimal, Dec)
        '-------------------------------------------------------------------------------------------
        'remove trailing zeros
        Done = False
        'only decimals can have trailing zeros
        If InStr(SOut, ".") = 0 And InStr(SOut, ",") = 0 Then Done = True
        ' The check above keeps a whole-number result such as "100" from being cut down to "1".
        ' Only text with a point or comma loses trailing zeros.
        While Done = False
            If Right(SOut, 1) = "0" Then
                SOut = Left(SOut, Len(SOut) - 1)
            Else
                Done = True
            End If
        End While
        '-------------------------------------------------------------------------------------------
        'in the case of infinitive decimals and num simple integer
        If Right(SOut, 1) = "," Or Right(SOut, 1) = "." Then
            ' All decimals were zeros, so the bare separator is replaced by a fresh zero-decimal
            ' format. 3.000 with Dec 3 becomes "3." and then "3", while 2.500 stops at "2.5".
            SOut = ThisDrawing.Utility.RealToString(Num, ZWCAD.ZcUnits.zcDecimal, 0)
        End If

        TrailManyZero = SOut
        '*******************************************************************************************

    End Function

    ''' <summary>
    ''' Linear search from LBound that stops at the first match. Slist must hold at least one
    ''' element, since Slist(PCount) is read before the bound is checked. Its upper bound must also
    ''' fit in a Short.
    ''' </summary>
    Function IsMember(ByRef Slist() As String, ByRef Item As String) As Boolean

        'return a boolean if the string Items is found in string array Slist
        '*******************************************************************************************

        'set variables
        Dim PCount As Short
        Dim PUBound As Short
        Dim Done As Boolean
        Dim Found As Boolean
        '-------------------------------------------------------------------------------------------
        'set variables
        PCount = LBound(Slist)
        PUBound = UBound(Slist)
        Done = False
        Found = False
        '-------------------------------------------------------------------------------------------
        While Done = False
            If Slist(PCount) = Item Then
                Done = True
                Found = True
            Else
                PCount = PCount + 1
            End If
            '--
            If PCount > PUBound Then Done = True
        End While
        '-------------------------------------------------------------------------------------------
        'return the function value
        IsMember = Found
        '*******************************************************************************************

    End Function

    ''' <summary>
    ''' Returns the index of the first match, so duplicates give the lowest index, and -1 when
    ''' absent. The array must be non-empty, with bounds that fit in a Short.
    ''' </summary>
    Function ElementIndex(ByRef Slist() As String, ByRef Item As String) As Short

        'Return the index of the string in the string array
        '*******************************************************************************************

        'set variables
        Dim Done As Boolean
        Dim Found As Boolean
        Dim PCount As Short
        Dim BUND As Short
        Dim PIndex As Short
        '-------------------------------------------------------------------------------------------
        'set variables
        PCount = LBound(Slist)
        BUND = UBound(Slist)
        Done = False
        Found = False
        '-------------------------------------------------------------------------------------------
        'search ...
        Do While Done = False
            If Slist(PCount) = Item Then
                Done = True
                Found = True
                PIndex = PCount
            Else
                PCount = PCount + 1
            End If
            '--
            If PCount > BUND Then Done = True
        Loop
        '-------------------------------------------------------------------------------------------
        'return fuction values
        If Found = True Then
            ElementIndex = PIndex
        Else
            ElementIndex = -1
        End If
        '*******************************************************************************************

    End Function

    ''' <summary>
    ''' Same search as ElementIndex but with Integer counters, so bounds above 32767 work. It still
    ''' needs at least one element.
    ''' </summary>
    Function SlistIndex(Slist As String(), Item As String) As Integer

        'Return the index of the string in the string array
        '*******************************************************************************************
        'set variables
        Dim Count1 As Integer
        Dim Bund As Integer
        Dim Done As Boolean
        Dim Found As Boolean
        Dim Pindex As Integer
        '-------------------------------------------------------------------------------------------
        'set variables '
        Count1 = LBound(Slist)
        Bund = UBound(Slist)
        Done = False
        Found = False
        '-------------------------------------------------------------------------------------------
        'search ...
        Do While Done = False
            If Slist(Count1) = Item Then
                Done = True
                Found = True
                Pindex = Count1
            Else
                Count1 = Count1 + 1
            End If
            '--
            If Count1 > Bund Then Done = True
        Loop
        '-------------------------------------------------------------------------------------------
        'return the function values
        If Found = True Then
            SlistIndex = Pindex
        Else
            SlistIndex = -1
        End If
        '*******************************************************************************************

    End Function

End Module
