Option Explicit On

Public Class CEventPostPreDraw
    Private Const cPI As Double = 3.14159265358979 'Math.PI
    ''' <summary>
    ''' Radius in pixels of the circle the labels travel around the chart centre.
    ''' </summary>
    Private Const cHeight As Integer = 45

    ''' <summary>
    ''' Angle in degrees. Stepping it with UpdatePostDrawPosition keeps it in the range 0 to 359.
    ''' </summary>
    Private m_CurPos As Integer = 0
    Public Property CurPosition() As Integer
        Get
            Return m_CurPos
        End Get
        Set(ByVal value As Integer)
            m_CurPos = value
        End Set
    End Property

    Private sin(360) As Double
    Private cos(360) As Double


    ''' <summary>
    ''' This function sends a sting to the passed hdc (Graphics Context)
    ''' </summary>
    ''' <param name="hdc">HDC to Draw, passed by reference</param>
    ''' <param name="x">X position to draw</param>
    ''' <param name="y">Y position to draw</param>
    ''' <param name="lpString">String to use</param>
    Public Declare Function TextOut Lib "gdi32" Alias "TextOutA" (ByVal hdc As Int32, ByVal x As Int32, ByVal y As Int32, ByVal lpString As String, ByVal nCount As Int32) As Int32

    ''' <summary>
    ''' Post Draw Event
    ''' </summary>
    ''' <param name="hdc">Graphic Context Handle</param>
    ''' <param name="IRLeft">Internal Rectangle Area Left</param>
    ''' <param name="IRTop">Internal Rectangle Area Top</param>
    ''' <param name="IRWidth">Internal Rectangle Area Width</param>
    ''' <param name="IRHeight">Internal Rectangle Area Height</param>
    Public Sub PostDraw(ByVal hdc As IntPtr, ByVal IRLeft As Long, ByVal IRTop As Long, ByVal IRWidth As Long, ByVal IRHeight As Long)
        Dim lPosition As Integer = CurPosition
        ' At position 90, lSin is 45 and lCos is about 0, so Postdraw sits 45 pixels right of the
        ' centre.
        Dim lSin = cHeight * Math.Sin((lPosition * cPI) / 180)
        Dim lCos = cHeight * Math.Cos((lPosition * cPI) / 180)

        ' The count 8 must match the length of "Postdraw". Only PostDraw advances the angle, so
        ' each redraw moves both labels one degree.
        TextOut(hdc, CInt(IRLeft + (IRWidth / 2) + lSin), CInt(IRTop + (IRHeight / 2) + lCos), "Postdraw", 8)
        UpdatePostDrawPosition()
    End Sub

    ''' <summary>
    ''' Pre draw Event
    ''' </summary>
    ''' <param name="hdc">Graphic Context Handle</param>
    ''' <param name="IRLeft">Internal Rectangle Area Left</param>
    ''' <param name="IRTop">Internal Rectangle Area Top</param>
    ''' <param name="IRWidth">Internal Rectangle Area Width</param>
    ''' <param name="IRHeight">Internal Rectangle Area Height</param>
    Public Sub PreDraw(ByVal hdc As IntPtr, ByVal IRLeft As Long, ByVal IRTop As Long, ByVal IRWidth As Long, ByVal IRHeight As Long)
        Dim lPosition As Integer = CurPosition
        Dim lSin = cHeight * Math.Sin((lPosition * cPI) / 180)
        Dim lCos = cHeight * Math.Cos((lPosition * cPI) / 180)

        ' Sin and cos are swapped compared with PostDraw, which mirrors this label across the
        ' diagonal. At 90 degrees Predraw sits 45 pixels below the centre. The count 7 matches
        ' "Predraw".
        TextOut(hdc, CInt(IRLeft + (IRWidth / 2) + lCos), CInt(IRTop + (IRHeight / 2) + lSin), "Predraw", 7)
    End Sub
    ''' <summary>
    ''' Updates the Postdraw Position
    ''' </summary>
    Public Sub UpdatePostDrawPosition()
        CurPosition += 1
        ' Wraps after 359 so the next redraw starts again at angle 0.
        If m_CurPos = 360 Then
            CurPosition = 0
        End If
    End Sub

End Class
