''' <summary>
''' Defines three independent value holders: CLoHi for an inclusive integer range, CLevel for a
''' black/gray/white integer triple, and CLTRB for left, top, right and bottom Single values whose
''' properties clamp negatives to zero. Each keeps its data in public fields that callers may also
''' set directly.
''' </summary>
Public Class CLoHi
    Public Lo As Integer
    Public Hi As Integer
    Public Sub New(ByVal rLo As Integer, ByVal rHi As Integer)
        Lo = rLo
        Hi = rHi
    End Sub
    ''' <summary>
    ''' Both ends count, so Lo=3 and Hi=7 give 5. Setting keeps Lo and moves Hi; values below 1
    ''' become 1, so this setter never puts Hi below Lo.
    ''' </summary>
    Public Property Length() As Integer
        Get
            Return Hi - Lo + 1
        End Get
        Set(ByVal value As Integer)
            If value < 1 Then value = 1
            Hi = Lo + value - 1
        End Set
    End Property
    Public ReadOnly Property Center() As Integer
        Get
            ' Integer division drops the fraction; for example, Lo=3 and Hi=6 give 4.
            Return (Hi + Lo) \ 2
        End Get
    End Property
End Class

Public Class CLevel
    Public Black As Integer
    Public Gray As Integer
    Public White As Integer
    Public Sub New(ByVal b As Integer, ByVal g As Integer, ByVal w As Integer)
        Black = b
        Gray = g
        White = w
    End Sub
    ''' <summary>
    ''' Returns a separate object, so changing the copy leaves the original unchanged.
    ''' </summary>
    Public Function Clone() As CLevel
        Return New CLevel(Black, Gray, White)
    End Function
End Class

Public Class CLTRB
    Public mLeft As Single = 0
    Public mTop As Single = 0
    Public mRight As Single = 0
    Public mBottom As Single = 0
    Public Sub New()
    End Sub
    Public Sub New(ByVal l As Single, ByVal t As Single, ByVal r As Single, ByVal b As Single)
        mLeft = l
        mTop = t
        mRight = r
        mBottom = b
    End Sub
    ''' <summary>
    ''' Copies through the clamping properties, so negative fields in c arrive as 0. Nothing leaves
    ''' all four fields at 0.
    ''' </summary>
    Public Sub New(ByRef c As CLTRB)
        If c Is Nothing Then Return
        mLeft = c.Left
        mTop = c.Top
        mRight = c.Right
        mBottom = c.Bottom
    End Sub
    ''' <summary>
    ''' Linear interpolation: per=0 gives s and per=1 gives e. With s.Left=10, e.Left=30 and
    ''' per=0.25, mLeft becomes 15. A per outside 0 to 1 can store negative fields.
    ''' </summary>
    Public Sub New(ByRef s As CLTRB, ByRef e As CLTRB, ByVal per As Single)
        mLeft = (e.Left - s.Left) * per + s.Left
        mTop = (e.Top - s.Top) * per + s.Top
        mRight = (e.Right - s.Right) * per + s.Right
        mBottom = (e.Bottom - s.Bottom) * per + s.Bottom
    End Sub
    ''' <summary>
    ''' Tests the raw fields, so it is True when all four are zero or negative.
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return mLeft <= 0 And mTop <= 0 And mRight <= 0 And mBottom <= 0
        End Get
    End Property
    ''' <summary>
    ''' Negative values are stored and read as 0; the other three edges behave the same way.
    ''' </summary>
    Public Property Left() As Single
        Get
            Return Math.Max(0, mLeft)
        End Get
        Set(ByVal value As Single)
            mLeft = Math.Max(0, value)
        End Set
    End Property
    Public Property Top() As Single
        Get
            Return Math.Max(0, mTop)
        End Get
        Set(ByVal value As Single)
            mTop = Math.Max(0, value)
        End Set
    End Property
    Public Property Right() As Single
        Get
            Return Math.Max(0, mRight)
        End Get
        Set(ByVal value As Single)
            mRight = Math.Max(0, value)
        End Set
    End Property
    Public Property Bottom() As Single
        Get
            Return Math.Max(0, mBottom)
        End Get
        Set(ByVal value As Single)
            mBottom = Math.Max(0, value)
        End Set
    End Property
End Class
