''' <summary>
''' FoodItem holds one record of numeric values (all Single except the Long Record and Weight) plus
''' two text fields, Desc and Port. CopyTo and CopyFrom copy every private field between two
''' instances, so the two calls mirror each other. ImportString parses a line-based text block: Desc
''' comes first, then Port, then "key=value" lines. ProcString builds the same layout. Record,
''' Weight and Refu are not part of that text, so a round trip through ProcString and ImportString
''' leaves them as they were on the receiving object.
''' </summary>
Public Class FoodItem
    ''' <summary>
    ''' mdesc starts as "" but mport has no initializer, so on a new object Desc returns "" while
    ''' Port returns Nothing until something sets it.
    ''' </summary>
    Private mdesc As String = ""
    Private mport As String
    Private mcal As Single
    Private mpro As Single
    Private msod As Single
    Private mfib As Single
    Private mcho As Single
    Private mcrb As Single
    Private mfat As Single
    Private msug As Single
    ''' <summary>
    ''' Record and Weight change only through their setters or CopyTo/CopyFrom; ImportString neither
    ''' reads nor resets them.
    ''' </summary>
    Private mrecord As Long
    Private mweight As Long
    Private mpoly As Single
    Private msat As Single
    Private mmono As Single
    ''' <summary>
    ''' Like Record and Weight, mrefu is absent from the text format, and ImportString leaves its
    ''' value unchanged.
    ''' </summary>
    Private mrefu As Single


    Public Property Sug() As Single
        Get
            Return msug
        End Get
        Set(ByVal Value As Single)
            msug = Value
        End Set
    End Property


    Public Property Weight() As Long
        Get
            Return mweight
        End Get
        Set(ByVal Value As Long)
            mweight = Value
        End Set
    End Property

    Public Property Record() As Long
        Get
            Return mrecord
        End Get
        Set(ByVal Value As Long)
            mrecord = Value
        End Set
    End Property

    Public Property Refu() As Single
        Get
            Return mrefu
        End Get
        Set(ByVal Value As Single)
            mrefu = Value
        End Set
    End Property

    Public Property Sat() As Single
        Get
            Return msat
        End Get
        Set(ByVal Value As Single)
            msat = Value
        End Set
    End Property
    Public Property Mono() As Single
        Get
            Return mmono
        End Get
        Set(ByVal Value As Single)
            mmono = Value
        End Set
    End Property

    Public Property Poly() As Single
        Get
            Return mpoly
        End Get
        Set(ByVal Value As Single)
            mpoly = Value
        End Set
    End Property

    Public Property Fat() As Single
        Get
            Return mfat
        End Get
        Set(ByVal Value As Single)
            mfat = Value
        End Set
    End Property

    Public Property Crb() As Single
        Get
            Return mcrb
        End Get
        Set(ByVal Value As Single)
            mcrb = Value
        End Set
    End Property

    Public Property Cho() As Single
        Get
            Return mcho
        End Get
        Set(ByVal Value As Single)
            mcho = Value
        End Set
    End Property

    Public Property Fib() As Single
        Get
            Return mfib
        End Get
        Set(ByVal Value As Single)
            mfib = Value
        End Set
    End Property

    Public Property Sod() As Single
        Get
            Return msod
        End Get
        Set(ByVal Value As Single)
            msod = Value
        End Set
    End Property

    Public Property Pro() As Single
        Get
            Return mpro
        End Get
        Set(ByVal Value As Single)
            mpro = Value
        End Set
    End Property

    Public Property Cal() As Single
        Get
            Return mcal
        End Get
        Set(ByVal Value As Single)
            mcal = Value
        End Set
    End Property

    Public Property Desc() As String
        Get
            Return mdesc
        End Get
        Set(ByVal Value As String)
            mdesc = Value
        End Set
    End Property

    Public Property Port() As String
        Get
            Return mport
        End Get
        Set(ByVal Value As String)
            mport = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies field by field straight into the target's private fields, including Record, Weight
    ''' and Refu, which the text format drops; a Nothing target throws before any field is written.
    ''' </summary>
    Public Sub CopyTo(ByVal item As FoodItem)
        item.mdesc = Me.mdesc
        item.mport = Me.mport
        item.mcal = Me.mcal
        item.mcrb = Me.mcrb
        item.msod = Me.msod
        item.mfib = Me.mfib
        item.mfat = Me.mfat
        item.mcho = Me.mcho
        item.msug = Me.msug
        item.mrecord = Me.mrecord
        item.mweight = Me.mweight
        item.mpro = Me.mpro
        item.msat = Me.msat
        item.mpoly = Me.mpoly
        item.mmono = Me.mmono
        item.mrefu = Me.mrefu
    End Sub

    ''' <summary>
    ''' Mirror of CopyTo, so a.CopyFrom(b) leaves a in the same state as b.CopyTo(a).
    ''' </summary>
    Public Sub CopyFrom(ByVal item As FoodItem)
        mdesc = item.mdesc
        mport = item.mport
        mcal = item.mcal
        mcrb = item.mcrb
        msod = item.msod
        mfib = item.mfib
        mfat = item.mfat
        mcho = item.mcho
        msug = item.msug
        mrecord = item.mrecord
        mweight = item.mweight
        mpro = item.mpro
        msat = item.msat
        mpoly = item.mpoly
        mmono = item.mmono
        mrefu = item.mrefu
    End Sub

    Public Sub ImportString(ByVal tdat As String)
        Dim lDat() As String
        Dim sLine As String
        Dim ndx As Integer
        Dim lsfield As String
        Dim arr() As String
        ' Zeroes the parsed fields first, so any key missing from the input ends at 0 instead of
        ' keeping an old value; Record, Weight and Refu are deliberately not in this list.
        Cal = 0
        Fat = 0
        Cho = 0
        Sod = 0
        Crb = 0
        Fib = 0
        Pro = 0
        Sug = 0
        Sat = 0
        Mono = 0
        Poly = 0
        Desc = ""
        Port = ""
        ' Splits on CR only, and each line then has its LF removed, so CRLF and CR-only text both
        ' work; LF-only text stays one element, and Desc receives the whole text with its line
        ' breaks removed.
        lDat = Split(tdat, vbCr)

        Try
            For Each sLine In lDat
                sLine = Replace(sLine, vbLf, "")
                ' Lines are taken by position, blank ones included, so an empty first line gives
                ' an empty Desc and moves the real description into Port.
                ndx = ndx + 1
                If ndx = 1 Then
                    Desc = sLine
                ElseIf ndx = 2 Then
                    Port = sLine
                Else
                    ' Only arr(0) and arr(1) are used: "Cal=5=7" reads 5. Keys are not trimmed, so
                    ' " cal=5" matches nothing and is ignored.
                    arr = Split(sLine, "=")
                    If arr.Length > 1 Then
                        ' LCase makes "CAL" and "Cal" equal; an unknown key is skipped, and when a
                        ' key repeats, the last occurrence wins.
                        lsfield = LCase(arr(0))
                        If lsfield = "cal" Then
                            ' Val reads the leading numeric part with "." as the decimal point
                            ' whatever the culture: "12.5g" gives 12.5 and "abc" gives 0. CSng
                            ' then narrows the Double to Single.
                            Cal = CSng(Val(arr(1)))
                        ElseIf lsfield = "fat" Then
                            Fat = CSng(Val(arr(1)))
                        ElseIf lsfield = "cho" Then
                            Cho = CSng(Val(arr(1)))
                        ElseIf lsfield = "sod" Then
                            Sod = CSng(Val(arr(1)))
                        ElseIf lsfield = "crb" Then
                            Crb = CSng(Val(arr(1)))
                        ElseIf lsfield = "fib" Then
                            Fib = CSng(Val(arr(1)))
                        ElseIf lsfield = "pro" Then
                            Pro = CSng(Val(arr(1)))
                        ElseIf lsfield = "sug" Then
                            Sug = CSng(Val(arr(1)))
                        ElseIf lsfield = "sat" Then
                            Sat = CSng(Val(arr(1)))
                        ElseIf lsfield = "mono" OrElse lsfield = "mon" Then
                            Mono = CSng(Val(arr(1)))
                        ElseIf lsfield = "poly" OrElse lsfield = "pol" Then
                            Poly = CSng(Val(arr(1)))
                        End If
                    End If
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes Desc and Port first to match the positional reading in ImportString. Numbers take
    ''' "." as the decimal point, which Val reads. Record, Weight and Refu are not written. The
    ''' trailing CRLF yields an empty last line, which ImportString ignores because it has no "=".
    ''' </summary>
    Public Property ProcString() As String
        Get
            Dim buf As String
            buf = Desc & vbCrLf
            buf &= Port & vbCrLf
            ' With InvariantCulture, 12.5 is written as "12.5". In a comma-decimal culture a plain
            ' ToString would give "12,5", and Val would stop at the comma and read back 12.
            buf &= "Cal=" & Cal.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf
            buf &= "Fat=" & Fat.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf
            buf &= "Cho=" & Cho.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf
            buf &= "Sod=" & Sod.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf
            buf &= "Crb=" & Crb.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf
            buf &= "Fib=" & Fib.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf
            buf &= "Pro=" & Pro.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf
            buf &= "Sug=" & Sug.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf
            buf &= "Sat=" & Sat.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf
            ' Uses the short keys "Mon" and "Pol" even though the properties are Mono and Poly;
            ' ImportString accepts both forms.
            buf &= "Mon=" & Mono.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf
            buf &= "Pol=" & Poly.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf
            Return buf
        End Get
        Set(ByVal Value As String)

        End Set
    End Property
End Class
