Option Strict Off
Option Explicit On
''' <summary>
''' Mutable holder for a window's Left, Top, Width and Height as Integers, filled in Util from Form
''' properties, so the values use the form's own coordinates; being a class, it is shared by
''' reference.
''' </summary>
Public Class BSWindowPos
    ''' <summary>
    ''' All four fields start at zero, so a new instance describes an empty rectangle at the origin.
    ''' </summary>
    Private m_nTop As Integer
    Private m_nLeft As Integer
    Private m_nWidth As Integer
    Private m_nHeight As Integer

    Public Property Top() As Integer
        Get
            Top = m_nTop
        End Get
        Set(ByVal Value As Integer)
            m_nTop = Value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Left = m_nLeft
        End Get
        Set(ByVal Value As Integer)
            m_nLeft = Value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Width = m_nWidth
        End Get
        Set(ByVal Value As Integer)
            m_nWidth = Value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Height = m_nHeight
        End Get
        Set(ByVal Value As Integer)
            m_nHeight = Value
        End Set
    End Property
End Class
