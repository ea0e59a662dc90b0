Option Explicit On

''' <summary>
''' Groups the beam-quality fit class, the record it stores for each measured position, and a
''' fixed-window running average; the two constants set the starting wavelength and refractive
''' index.
''' </summary>
Module MSquareStats

    Private Const HeneLamda As Double = 632.8 'wavelength of hene laser in nm
    ''' <summary>
    ''' Nothing in the class assigns n after construction, so M2 always uses this value of 1.
    ''' </summary>
    Private Const ndef As Double = 1.0 'default value for refrective index
    ''' <summary>
    ''' One pair of widths measured at one position; it is stored as the value in the sorted sample
    ''' list keyed by z, so a second sample at the same z replaces the first.
    ''' </summary>
    Private Class Sample
        Public wx As Double
        Public wy As Double
        Public Sub New(ByVal wx As Double, ByVal wy As Double)
            Me.wx = wx
            Me.wy = wy
        End Sub
    End Class
    ''' <summary>
    ''' Collects widths keyed by position, and on Calculate fits each axis to w(z) = sqrt(W^2 +
    ''' theta^2 (z - Zl)^2); every derived property reads the fitted W, theta and Zl, so results
    ''' reflect the last Calculate, not samples added since.
    ''' </summary>
    Public Class MSquare
        ''' <summary>
        ''' Declared WithEvents so that, during NonLinearFit, its model callback reaches the handler
        ''' at the end of this class.
        ''' </summary>
        Private WithEvents mLSfit As CWWrapper.CWStat

        ''' <summary>
        ''' Below this count Calculate skips the fit, and Width can only look up raw samples at an
        ''' exact stored position.
        ''' </summary>
        Public Const minLSsize As Integer = 5 ' Minimum required number of samples to calculate

        Private mSamples As New SortedList() 'storing all data samples
        ''' <summary>
        ''' Every member reads and writes through this synchronized wrapper over mSamples, so
        ''' samples added from another thread do not corrupt the list; keys stay in ascending z
        ''' order.
        ''' </summary>
        Private mSSamples As SortedList 'thread safe list
        'values calculated from fit.
        Private Wlx As Double 'W at laser for x
        Private Wly As Double 'w at laser location for y
        Private Zlx As Double 'x waist location
        Private Zly As Double 'y waist location
        Private thetalx As Double 'half divergence angle for x
        Private thetaly As Double 'half divergence angle for y
        ''' <summary>
        ''' Serves as the starting guess for the waist position in the fit and as the z at which
        ''' FullDivergenceAngle evaluates the width.
        ''' </summary>
        Private fl As Double = 500 'focal length
        Private lamda As Double = HeneLamda 'measured laser wavelength
        Private n As Double = ndef 'refartive index
        ''' <summary>
        ''' Read only by Waistlocation, which subtracts its mapped waist position from this value.
        ''' </summary>
        Private Zlaser As Double 'measured laser location

        'as measured:
        Private mZ() As Double
        Private mWx() As Double
        Private mWy() As Double

        'fitted:
        Private mWFitx() As Double
        Private mWFity() As Double

        Public Sub New()
            ' Must run before any sample call, because every member goes through mSSamples rather
            ' than mSamples.
            mSSamples = SortedList.Synchronized(mSamples)
            mLSfit = New CWWrapper.CWStatClass()
        End Sub
        Public Property Wavelength() As Double
            Get
                Return lamda
            End Get
            Set(ByVal Value As Double)
                lamda = Value
            End Set
        End Property
        Public Property Focallength() As Double
            Get
                Return fl
            End Get
            Set(ByVal Value As Double)
                fl = Value
            End Set
        End Property
        Public Property Laserlocation() As Double
            Get
                Return Zlaser
            End Get
            Set(ByVal Value As Double)
                Zlaser = Value
            End Set
        End Property

        ''' <summary>
        ''' Scales the product of fitted W and theta by pi*n/(4*lamda)*1e6; for example W=1000,
        ''' theta=0.002, n=1 and lamda=632.8 give 2*3.1416/4/632.8*1e6 ≈ 2482.
        ''' </summary>
        Default Public ReadOnly Property M2(ByVal axis As Axis) As Double
            Get
                Select Case axis
                    Case Axis.X
                        Return Wlx * thetalx * Math.PI * n / 4.0 / lamda * 1000000
                    Case Axis.Y
                        Return Wly * thetaly * Math.PI * n / 4.0 / lamda * 1000000
                    Case Else
                End Select
            End Get
        End Property
        'full divergence angle in radians
        Public ReadOnly Property FullDivergenceAngle(ByVal axis As Axis) As Double
            Get
                ' Evaluates the width model at z equal to fl and divides by fl, so it needs a
                ' prior Calculate and a non-zero fl; W=0.5, theta=0.001, Zl=0, fl=500 gives
                ' sqrt(0.25+0.25)/500 ≈ 0.00141.
                Select Case axis
                    Case Axis.X
                        Return Width(Axis.X, fl) / fl
                    Case Axis.Y
                        Return Width(Axis.Y, fl) / fl
                    Case Else
                End Select
            End Get
        End Property
        'width at given location
        Public Function Width(ByVal axis As Axis, _
                              ByVal z As Double) As Double
            ' With enough samples the fitted curve is evaluated at any z; otherwise only the exact
            ' z of a stored sample yields a width, and any other z makes the list return Nothing,
            ' which gives 0.
            If SampleCount >= minLSsize Then
                Select Case axis
                    Case Axis.X
                        Return Math.Sqrt(Wlx ^ 2 + (thetalx ^ 2) * (z - Zlx) ^ 2)
                    Case Axis.Y
                        Return Math.Sqrt(Wly ^ 2 + (thetaly ^ 2) * (z - Zly) ^ 2)
                End Select
            Else
                Dim smp As Sample = CType(mSSamples.Item(z), Sample)
                If Not IsNothing(smp) Then
                    Select Case axis
                        Case Axis.X : Return smp.wx
                        Case Axis.Y : Return smp.wy
                    End Select
                Else : Return 0.0
                End If
            End If
        End Function
        'W0, beam waist, in um
        Public ReadOnly Property Beamwaist(ByVal axis As Axis) As Double
            Get
                Select Case axis
                    Case Axis.X
                        ' Divides W*theta by the divergence obtained at fl, so it inherits that
                        ' property's dependence on fl.
                        Return Wlx * thetalx / FullDivergenceAngle(Axis.X)
                    Case Axis.Y
                        Return Wly * thetaly / FullDivergenceAngle(Axis.Y)
                End Select
            End Get
        End Property
        'z0, waist location, abs and ord in mm, left is -
        Public ReadOnly Property Waistlocation(ByVal axis As Axis) As Double
            Get
                Select Case axis
                    Case Axis.X
                        ' Maps the fitted waist position through the focal length using the
                        ' squared ratio of Beamwaist to W, then measures it from Zlaser;
                        ' Zlaser=1000, fl=500, ratio 0.5 and Zl=600 give 1000-(500+0.25*100)=475.
                        Return Zlaser - (fl + ((Beamwaist(Axis.X) / Wlx) ^ 2 * (Zlx - fl)))
                    Case Axis.Y
                        Return Zlaser - (fl + ((Beamwaist(Axis.Y) / Wly) ^ 2 * (Zly - fl)))
                End Select
            End Get
        End Property
        'zr, rayligh range, ord and abs in mm
        Public ReadOnly Property RayleighRange(ByVal axis As Axis) As Double
            Get
                Return Beamwaist(axis) / FullDivergenceAngle(axis)
            End Get
        End Property
        ''' <summary>
        ''' Uses the raw fitted parameters with no focal-length step; a theta of 0 makes the Double
        ''' division give Infinity, or NaN when W is also 0.
        ''' </summary>
        Public ReadOnly Property ArtificialRayleigh(ByVal axis As Axis) As Double
            Get
                Select Case axis
                    Case Axis.X
                        Return Wlx / thetalx
                    Case Axis.Y
                        Return Wly / thetaly
                End Select
            End Get
        End Property
        Public ReadOnly Property ArtificialWaist(ByVal axis As Axis) As Double
            Get
                Select Case axis
                    Case Axis.X
                        Return Wlx
                    Case Axis.Y
                        Return Wly
                End Select
            End Get
        End Property
        Public ReadOnly Property ArtificialWaistLoc(ByVal axis As Axis) As Double
            Get
                Select Case axis
                    Case Axis.X
                        Return Zlx
                    Case Axis.Y
                        Return Zly
                End Select
            End Get
        End Property
        Public ReadOnly Property SampleCount() As Integer
            Get
                ' Counts the samples held now, which can differ from the number used by the last
                ' Calculate.
                Return mSSamples.Count
            End Get
        End Property
        Public ReadOnly Property SampleZ() As Double()
            Get
                ' These arrays are the ones built by the last Calculate, in ascending z order, and
                ' are Nothing before the first call; callers receive the same array objects.
                Return mZ
            End Get
        End Property
        Public ReadOnly Property SampleW(ByVal axis As Axis) As Double()
            Get
                Select Case axis
                    Case Axis.X : Return mWx
                    Case Axis.Y : Return mWy
                End Select
            End Get
        End Property
        Public ReadOnly Property FittedW(ByVal axis As Axis) As Double()
            Get
                Select Case axis
                    ' Holds the fit output at each sampled z, or the raw widths when fewer than
                    ' minLSsize samples were present.
                    Case Axis.X : Return mWFitx
                    Case Axis.Y : Return mWFity
                End Select
            End Get
        End Property
        Public Sub Reset()
            ' Clears samples only; fitted parameters and arrays keep their last values until
            ' Calculate runs again.
            mSSamples.Clear()
        End Sub
        Public Sub AddSample(ByVal wx As Double, _
                             ByVal wy As Double, _
                             ByVal z As Double)
            ' Indexer assignment adds a new key or overwrites an existing one, so a repeated z
            ' replaces the earlier widths instead of throwing as Add would.
            mSSamples(z) = New Sample(wx, wy)
        End Sub
        Public Sub RemoveSample(ByVal z As Double)
            ' A z that is not in the list is ignored.
            mSSamples.Remove(z)
        End Sub

        Public Sub Calculate()
            ' With no samples max_index is -1, so the three arrays come out empty.
            Dim max_index As Integer
            Dim wxvalues() As Double
            Dim wyvalues() As Double
            Dim zvalues() As Double
            Dim i As Integer
            Dim smp As Sample
            SyncLock mSSamples.SyncRoot
            max_index = SampleCount - 1
            ReDim wxvalues(max_index)
            ReDim wyvalues(max_index)
            ReDim zvalues(max_index)
            For i = 0 To max_index
                ' GetByIndex walks values in key order, so index i lines up with the i-th key
                ' copied below, keeping z and widths paired.
                smp = CType(mSSamples.GetByIndex(i), Sample)
                wxvalues(i) = smp.wx
                wyvalues(i) = smp.wy
            Next
            mSSamples.Keys.CopyTo(zvalues, 0)
            End SyncLock
            mZ = zvalues
            mWx = wxvalues
            mWy = wyvalues
            If SampleCount >= minLSsize Then
                mWFitx = LeastSquareFit(zvalues, wxvalues, Wlx, thetalx, Zlx)
                mWFity = LeastSquareFit(zvalues, wyvalues, Wly, thetaly, Zly)
            Else
                mWFitx = wxvalues
                mWFity = wyvalues
            End If
        End Sub
        ''' <summary>
        ''' var holds the starting guess W=1, theta=1, Zl=fl; after the call the coefficients are
        ''' read back from it and passed out through the ByRef arguments.
        ''' </summary>
        Private Function LeastSquareFit(ByVal z() As Double, _
                                        ByVal w() As Double, _
                                        ByRef wl As Double, _
                                        ByRef thetal As Double, _
                                        ByRef Zl As Double) As Double()
            Dim var() As Double = New Double() {1.0, 1.0, Focallength}
            Dim fitted() As Double
            Dim Err As Double

            Try

                ' If the fit throws, the exception is logged when enabled, the outputs are set
                ' to NaN and Nothing is returned.
                fitted = mLSfit.NonLinearFit(z, w, var, Err, 1000)
            Catch ex As Exception

                If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "MSquare 0")
                wl = Double.NaN
                thetal = Double.NaN
                Zl = Double.NaN
                Return Nothing

            End Try

            ' The model only squares W and theta, so the fit may settle on negative values; Abs
            ' keeps the reported width and divergence non-negative.
            wl = Math.Abs(var(0))
            thetal = Math.Abs(var(1))
            Zl = var(2)

            Return fitted

        End Function

        ''' <summary>
        ''' The fitter calls this for each x; it is the same curve as Width, with the coefficients
        ''' ordered W, theta, Zl as laid out in var.
        ''' </summary>
        Private Sub mLSfit_NonLinearFitModelProcedure(ByRef x As Object, ByRef Coefficients As Object, ByRef f As Object) Handles mLSfit.NonLinearFitModelProcedure
            f = Math.Sqrt(Coefficients(0) ^ 2 + Coefficients(1) ^ 2 * (x - Coefficients(2)) ^ 2)
        End Sub

    End Class

    ''' <summary>
    ''' A fixed-size circular buffer that keeps running sums of the values and of their squares, so
    ''' Mean and StdDev need no loop; both return NaN until the buffer has been filled once.
    ''' </summary>
    Public Class RunningAverage
        Private Const defaultsize As Integer = 5
        Private mBuffer() As Double
        Private full As Boolean
        Private [next] As Integer
        Private sum As Double = 0.0
        Private sum2 As Double = 0.0

        Public Sub New(Optional ByVal size As Integer = defaultsize)
            ' The upper bound of size-1 gives exactly size slots.
            ReDim mBuffer(size - 1)
            Dim i As Integer
            For i = 0 To size - 1
                mBuffer(i) = 0.0
            Next
            Clear()
        End Sub

        Public Sub Clear()
            ' Every member locks the buffer's SyncRoot, so Add, Clear and the readers never
            ' interleave.
            SyncLock mBuffer.SyncRoot
                full = False
                [next] = 0
            End SyncLock
        End Sub

        Public Sub Add(ByVal val As Double)
            SyncLock mBuffer.SyncRoot
                ' Subtracting the value being overwritten keeps both sums equal to the buffer's
                ' current contents; size 3 holding 1,2,3 and adding 4 replaces 1, so sum goes from
                ' 6 to 9.
                sum += val - mBuffer([next])
                sum2 += (val * val) - mBuffer([next]) ^ 2
                mBuffer([next]) = val
                [next] += 1
                ' Wrapping to slot 0 marks the window as full, which is what makes Mean and StdDev
                ' return numbers.
                If [next] = mBuffer.Length Then
                    [next] = 0
                    full = True
                End If
            End SyncLock
        End Sub

        Public ReadOnly Property Mean() As Double
            Get
                SyncLock mBuffer.SyncRoot
                    If full Then
                        Return (sum) / (mBuffer.Length)
                    Else
                        Return Double.NaN
                    End If
                End SyncLock
            End Get
        End Property

        Public ReadOnly Property StdDev() As Double
            Get
                SyncLock mBuffer.SyncRoot
                    If full Then
                        Dim length As Double = mBuffer.Length
                        ' Sample standard deviation from (sum2 - sum^2/n)/(n-1), with Abs
                        ' absorbing a small negative from rounding; 1,2,3 gives (14-36/3)/2 = 1,
                        ' so the result is 1.
                        Return Math.Sqrt(Math.Abs(sum2 - sum * sum / length) / (length - 1.0))
                    Else
                        Return Double.NaN
                    End If
                End SyncLock
            End Get
        End Property
    End Class

End Module
