' Stands in for AMTWebEditNET's ProgBarPlus progress bar with its cBlendItems and cFocalPoints
' settings: a Windows Forms ProgressBar. It keeps the appearance settings the designers give it;
' a running Cylon bar is shown as a marquee, any other as a plain bar.

Public Class ProgBarPlus
    Inherits ProgressBar

    Public Enum eBarStyle
        BarStyleFillByBlend
        Cylon
    End Enum

    Public Enum eBarType
        BarTypeHorizontal
        Circular
    End Enum

    ''' <summary>
    ''' Corner radii of the bar.
    ''' </summary>
    Public Class cCorners
        Public Property All As Short
        Public Property LowerLeft As Short
        Public Property LowerRight As Short
        Public Property UpperLeft As Short
        Public Property UpperRight As Short
    End Class

    Private m_enBarStyleFill As eBarStyle
    Private m_blnCylonRun As Boolean

    Public Property BarColorBlend As cBlendItems
    Public Property BarColorSolid As Color
    Public Property BarColorSolidB As Color
    Public Property BarLengthValue As Short
    Public Property BarPadding As Padding
    Public Property BarStyleLinear As Drawing2D.LinearGradientMode
    Public Property BarStyleTexture As Image
    Public Property BarType As eBarType
    Public Property BorderWidth As Short
    Public ReadOnly Property Corners As New cCorners
    Public Property CylonInterval As Short
    Public Property CylonMove As Single
    Public Property FocalPoints As cFocalPoints
    Public Property ShapeTextFont As Font

    Public Property BarStyleFill As eBarStyle
        Get
            Return m_enBarStyleFill
        End Get
        Set(value As eBarStyle)
            m_enBarStyleFill = value
            ApplyStyle()
        End Set
    End Property

    Public Property CylonRun As Boolean
        Get
            Return m_blnCylonRun
        End Get
        Set(value As Boolean)
            m_blnCylonRun = value
            ApplyStyle()
        End Set
    End Property

    Private Sub ApplyStyle()
        Style = If(m_enBarStyleFill = eBarStyle.Cylon AndAlso m_blnCylonRun, ProgressBarStyle.Marquee, ProgressBarStyle.Continuous)
    End Sub
End Class

''' <summary>
''' The colours of a blended bar and where along the bar (0 to 1) each one lies.
''' </summary>
Public Class cBlendItems
    Public Property iColor As Color()
    Public Property iPoint As Single()
End Class

''' <summary>
''' Centre and focus scales of a circular bar's gradient.
''' </summary>
Public Class cFocalPoints
    Public Property CenterPoint As PointF
    Public Property FocusScales As PointF
End Class
