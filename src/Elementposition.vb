''' <summary>
''' Holds the placement of one element: X and Y coordinates, a rotation, a scale factor and a hidden
''' flag. Each value sits behind a read/write property with no checks, so any Double, including
''' negative or NaN, is stored as given.
''' </summary>
Public Class Elementposition
    Private m_Xwert As Double = 0
    Private m_Ywert As Double = 0
    Private m_Rotation As Double = 0
    ''' <summary>
    ''' Starts at 0 rather than 1, so a new instance reports zero scale until a caller sets it.
    ''' </summary>
    Private m_Skalierung As Double = 0
    Private m_Hidden As Boolean = False

    Property xWert() As Double
        Get
            Return m_Xwert
        End Get
        Set(ByVal value As Double)
            m_Xwert = value
        End Set
    End Property

    Property yWert() As Double
        Get
            Return m_Ywert
        End Get
        Set(ByVal value As Double)
            m_Ywert = value
        End Set
    End Property

    Property Rotation() As Double
        Get
            Return m_Rotation
        End Get
        Set(ByVal value As Double)
            m_Rotation = value
        End Set
    End Property

    Property Skalierung() As Double
        Get
            Return m_Skalierung
        End Get
        Set(ByVal value As Double)
            m_Skalierung = value
        End Set
    End Property

    Property Hidden() As Boolean
        Get
            Return m_Hidden
        End Get
        Set(ByVal value As Boolean)
            m_Hidden = value
        End Set
    End Property

End Class
