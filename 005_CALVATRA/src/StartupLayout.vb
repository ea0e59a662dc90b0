Option Strict Off
Option Explicit On
''' <summary>
''' Groups six BSWindowPos objects, one per window, each exposed through a read-write property that
''' stores and returns the object reference itself.
''' </summary>
Public Class StartupLayout
    Private m_BSWPControlPanel As BSWindowPos
    Private m_BSWP2Display As BSWindowPos
    Private m_BSWP3Display As BSWindowPos
    Private m_BSWPProfile2 As BSWindowPos
    Private m_BSWPProfile1 As BSWindowPos
    Private m_BSWPResults As BSWindowPos

    'PURPOSE: Provides the initial position of the control panel in beamscan.
    Public Property ControlPanel() As BSWindowPos
        Get
            ' Returns the stored object, not a copy, so a caller that edits its fields edits this
            ' layout directly.
            ControlPanel = m_BSWPControlPanel
        End Get
        Set(ByVal Value As BSWindowPos)
            ' The setter keeps the caller's reference, so later changes the caller makes to that
            ' BSWindowPos also show up here; the same holds for every property in this class.
            m_BSWPControlPanel = Value
        End Set
    End Property
    'PURPOSE: Provides the initial position of the Two Display - Default view in beamscan.
    Public Property TwoDisplay() As BSWindowPos
        Get
            TwoDisplay = m_BSWP2Display
        End Get
        Set(ByVal Value As BSWindowPos)
            m_BSWP2Display = Value
        End Set
    End Property
    'PURPOSE: Provides the initial position of the Three Display - Default view in beamscan.
    Public Property ThreeDisplay() As BSWindowPos
        Get
            ThreeDisplay = m_BSWP3Display
        End Get
        Set(ByVal Value As BSWindowPos)
            m_BSWP3Display = Value
        End Set
    End Property
    'PURPOSE: Provides the initial position of the first dimentional profile.
    Public Property Profile2() As BSWindowPos
        Get
            Profile2 = m_BSWPProfile2
        End Get
        Set(ByVal Value As BSWindowPos)
            m_BSWPProfile2 = Value
        End Set
    End Property
    'PURPOSE: Provides the initial position of the second dimentional profile.
    Public Property Profile1() As BSWindowPos
        Get
            Profile1 = m_BSWPProfile1
        End Get
        Set(ByVal Value As BSWindowPos)
            m_BSWPProfile1 = Value
        End Set
    End Property
    'PURPOSE: Provides the initial position of the results.
    Public Property Results() As BSWindowPos
        Get
            Results = m_BSWPResults
        End Get
        Set(ByVal Value As BSWindowPos)
            m_BSWPResults = Value
        End Set
    End Property
    ''' <summary>
    ''' Each window gets its own instance, so every getter returns a zero-filled BSWindowPos rather
    ''' than Nothing until a setter replaces it, and editing one window's position never touches
    ''' another's.
    ''' </summary>
    Public Sub New()
        m_BSWPControlPanel = New BSWindowPos
        m_BSWP2Display = New BSWindowPos
        m_BSWP3Display = New BSWindowPos
        m_BSWPProfile2 = New BSWindowPos
        m_BSWPProfile1 = New BSWindowPos
        m_BSWPResults = New BSWindowPos
    End Sub
End Class
