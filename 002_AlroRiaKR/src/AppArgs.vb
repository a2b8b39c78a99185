''' <summary>
''' Plain settings holder with no logic of its own. For each of the seven quantities Cal, Pro, Cho,
''' Sod, Fib, Crb and Fat it holds a target and a fudge value, each a Single. It also holds a RegKey
''' string and an SDate. Every property only reads or writes its own private backing field, so each
''' value stays whatever was last assigned, and nothing is checked or derived here. Fields never set
''' keep the .NET defaults: zero for the Singles and Nothing for RegKey.
''' </summary>
Public Class AppArgs

    Private mCalTarg As Single
    Private mProTarg As Single
    Private mChoTarg As Single
    Private mSodTarg As Single
    Private mFibTarg As Single
    Private mCrbTarg As Single
    Private mFatTarg As Single

    ''' <summary>
    ''' Each fudge field pairs one for one with a target field above. This class never combines a
    ''' fudge value with its target, so how the two interact is left to callers.
    ''' </summary>
    Private mCalFudge As Single
    Private mProFudge As Single
    Private mChoFudge As Single
    Private mSodFudge As Single
    Private mFibFudge As Single
    Private mCrbFudge As Single
    Private mFatFudge As Single

    Private mRegKey As String
    Private mSDate As Date
    ''' <summary>
    ''' SDateFlag is a public field, not a property, and this class never reads or writes it, so its
    ''' meaning comes from the callers that use it alongside SDate.
    ''' </summary>
    Public SDateFlag As Integer
    ''' <summary>
    ''' The brackets around SDate and RegKey only escape the identifiers; these properties behave
    ''' like the unbracketed ones below.
    ''' </summary>
    Public Property [SDate]() As Date
        Get
            Return mSDate
        End Get
        Set(ByVal Value As Date)
            mSDate = Value
        End Set
    End Property

    Public Property [RegKey]() As String
        Get
            Return mRegKey
        End Get

        Set(ByVal Value As String)
            mRegKey = Value
        End Set
    End Property

    Property CalTarg() As Single
        Get
            ' Assigning to the property name sets the getter's return value, the older VB form of
            ' Return; every unbracketed property in this class uses it.
            CalTarg = mCalTarg
        End Get
        Set(ByVal Value As Single)
            mCalTarg = Value
        End Set
    End Property

    Property ProTarg() As Single
        Get
            ProTarg = mProTarg
        End Get
        Set(ByVal Value As Single)
            mProTarg = Value
        End Set
    End Property
    Property FatTarg() As Single
        Get
            FatTarg = mFatTarg
        End Get
        Set(ByVal Value As Single)
            mFatTarg = Value
        End Set
    End Property
    Property ChoTarg() As Single
        Get
            ChoTarg = mChoTarg
        End Get
        Set(ByVal Value As Single)
            mChoTarg = Value
        End Set
    End Property

    Property CrbTarg() As Single
        Get
            CrbTarg = mCrbTarg
        End Get
        Set(ByVal Value As Single)
            mCrbTarg = Value
        End Set
    End Property
    Property SodTarg() As Single
        Get
            SodTarg = mSodTarg
        End Get
        Set(ByVal Value As Single)
            mSodTarg = Value
        End Set
    End Property
    Property FibTarg() As Single
        Get
            FibTarg = mFibTarg
        End Get
        Set(ByVal Value As Single)
            mFibTarg = Value
        End Set
    End Property
    Property CalFudge() As Single
        Get
            CalFudge = mCalFudge
        End Get
        Set(ByVal Value As Single)
            mCalFudge = Value
        End Set
    End Property
    Property ProFudge() As Single
        Get
            ProFudge = mProFudge
        End Get
        Set(ByVal Value As Single)
            mProFudge = Value
        End Set
    End Property
    Property FatFudge() As Single
        Get
            FatFudge = mFatFudge
        End Get
        Set(ByVal Value As Single)
            mFatFudge = Value
        End Set
    End Property
    Property ChoFudge() As Single
        Get
            ChoFudge = mChoFudge
        End Get
        Set(ByVal Value As Single)
            mChoFudge = Value
        End Set
    End Property
    Property CrbFudge() As Single
        Get
            CrbFudge = mCrbFudge
        End Get
        Set(ByVal Value As Single)
            mCrbFudge = Value
        End Set
    End Property
    Property SodFudge() As Single
        Get
            SodFudge = mSodFudge
        End Get
        Set(ByVal Value As Single)
            mSodFudge = Value
        End Set
    End Property
    Property FibFudge() As Single
        Get
            FibFudge = mFibFudge
        End Get
        Set(ByVal Value As Single)
            mFibFudge = Value
        End Set
    End Property
End Class
