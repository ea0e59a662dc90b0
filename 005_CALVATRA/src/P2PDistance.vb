Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Threading

''' <summary>
''' Holds the list of measured point pairs and the two record types used for them.
''' </summary>
Module P2PDistance

    ' Class
    Public Class P2PDistances
        ''' <summary>
        ''' Pairs are keyed by the integer given to AddCouple, and Add throws on a duplicate key,
        ''' while retrieval, replacement and removal go by sorted position instead of by key.
        ''' </summary>
        Public mDistances As System.Collections.SortedList
        ''' <summary>
        ''' The methods here neither read nor write these flags or the color; only mnNextIndex is
        ''' kept in step with adds, removals and clears.
        ''' </summary>
        Public mbDistanceFirstClick As Boolean = True
        Public mbTwoDDistanceDlgOn As Boolean = False
        Public mnNextIndex As Integer = 0
        Public mDistanceLinesColor As Color = Color.Red
        Public mbDistancePreviewLine As Boolean = False
        ''' <summary>
        ''' A Mutex belongs to the thread that acquired it, so each method releases it on the same
        ''' thread right after its single list call.
        ''' </summary>
        Private mDistancesMutex As Mutex

        Public Sub New()
            MyBase.New()
            mDistances = SortedList.Synchronized(New SortedList)
            mDistancesMutex = New Mutex
        End Sub

        Friend ReadOnly Property Count() As Integer
            Get
                Return mDistances.Count
            End Get
        End Property

        ' Add to the list
        Friend Sub AddCouple(ByVal nValue As Integer, ByVal CoupleInfo As FullCoupleInfo)
            ' Waits at most 200 ms; on timeout the pair is not added and only an optional log
            ' entry records it.
            If mDistancesMutex.WaitOne(200, False) Then
                Try
                    mDistances.Add(nValue, CoupleInfo)
                    ' The counter rises only after Add returns, so it matches Count as long as every
                    ' call gets the mutex.
                    mnNextIndex += 1
                Finally
                    mDistancesMutex.ReleaseMutex()
                End Try
            ElseIf LogErrors And LogMutexWaits Then
                LogGotMutexToErrorLog("mDistancesMutex", True, Me, "AddCouple")
            End If
        End Sub

        ' Get the next index
        ' not really usefull
        Friend Function GetNextIndex() As Integer
            ' Returns the counter, which is not necessarily the largest key in use.
            Return mnNextIndex
        End Function

        ' Remove one couple
        Friend Sub RemoveCouple(ByVal nValue As Integer)
            If mDistancesMutex.WaitOne(200, False) Then
                ' nValue is a position in key order here, not the key passed to AddCouple.
                Try
                    mDistances.RemoveAt(nValue)
                    mnNextIndex -= 1
                Finally
                    mDistancesMutex.ReleaseMutex()
                End Try
            ElseIf LogErrors And LogMutexWaits Then
                LogGotMutexToErrorLog("mDistancesMutex", True, Me, "RemoveCouple")
            End If
        End Sub

        ' Remove all couple
        Friend Sub RemoveAllCouple()
            If mDistancesMutex.WaitOne(200, False) Then
                mDistances.Clear()
                mnNextIndex = 0
                mDistancesMutex.ReleaseMutex()
            ElseIf LogErrors And LogMutexWaits Then
                LogGotMutexToErrorLog("mDistancesMutex", True, Me, "RemoveAllCouple")
            End If
        End Sub

        ' get one couple
        Friend Function GetCouple(ByVal nValue As Integer) As FullCoupleInfo
            Dim anObject As Object
            Dim myCouple As FullCoupleInfo
            If mDistancesMutex.WaitOne(200, False) Then
                ' On timeout the function reaches its end without a Return, so the caller gets
                ' Nothing.
                Try
                    anObject = mDistances.GetByIndex(nValue)
                    myCouple = CType(anObject, FullCoupleInfo)
                Finally
                    mDistancesMutex.ReleaseMutex()
                End Try
                Return myCouple
            ElseIf LogErrors And LogMutexWaits Then
                LogGotMutexToErrorLog("mDistancesMutex", True, Me, "GetCouple")
            End If
        End Function

        ' Replace one couple
        Friend Sub ReplaceCouple(ByVal nValue As Integer, ByVal CoupleInfo As FullCoupleInfo)
            If mDistancesMutex.WaitOne(200, False) Then
                ' Replaces the value at that position and leaves its key unchanged.
                Try
                    mDistances.SetByIndex(nValue, CoupleInfo)
                Finally
                    mDistancesMutex.ReleaseMutex()
                End Try
            ElseIf LogErrors And LogMutexWaits Then
                LogGotMutexToErrorLog("mDistancesMutex", True, Me, "ReplaceCouple")
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Both endpoints of one measured pair in millimetres and in pixels, plus the scaling factor.
    ''' </summary>
    Public Class FullCoupleInfo
        Public mPosition1mm As Aperture.DPoint
        Public mPosition1pix As Aperture.DPoint
        Public mPosition2mm As Aperture.DPoint
        Public mPosition2pix As Aperture.DPoint
        Public mScalingFactor As Aperture.DPoint

        Public Sub New()
            mPosition1mm = New Aperture.DPoint
            mPosition1pix = New Aperture.DPoint
            mPosition2mm = New Aperture.DPoint
            mPosition2pix = New Aperture.DPoint
            mScalingFactor = New Aperture.DPoint
        End Sub

        ''' <summary>
        ''' Takes no target: it builds and returns a new instance with each field assigned from this
        ''' one, and whether the points are shared depends on whether DPoint is a class or a
        ''' structure.
        ''' </summary>
        Public Function CopyTo() As FullCoupleInfo
            Dim RetVal As New FullCoupleInfo
            RetVal.mPosition1mm = mPosition1mm
            RetVal.mPosition1pix = mPosition1pix
            RetVal.mPosition2mm = mPosition2mm
            RetVal.mPosition2pix = mPosition2pix
            RetVal.mScalingFactor = mScalingFactor
            Return RetVal
        End Function
    End Class

    ''' <summary>
    ''' Holds only a first point, in millimetres and pixels.
    ''' </summary>
    Public Class DrawingCoupleInfo
        Public mPosition1mm As Aperture.DPoint
        Public mPosition1pix As Aperture.DPoint

        Public Sub New()
            mPosition1mm = New Aperture.DPoint
            mPosition1pix = New Aperture.DPoint
        End Sub
    End Class
End Module
