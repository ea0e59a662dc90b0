Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
''' <summary>
''' Holds the Gaussian fit settings written through automation and computes a one-dimensional
''' Gaussian fit on demand from the stored frame. Setters check a plain integer range and store the
''' value. Every readout calls Calc afresh, which reads the settings, builds the profile into
''' mPlotData and fits it, so a result reflects the settings in force when it is read.
''' </summary>
Friend Class AutomationGaussian
	
	''' <summary>
	''' Set only through UpdateFrame. Calc works on whatever frame was last stored here.
	''' </summary>
	Protected mFrame As Video.VideoFrame
	
	Protected m_nAlignTo As GlobAutom.AlignToEnum
	''' <summary>
	''' 1 turns baseline subtraction on and 0 turns it off; Calc converts it to a Boolean by
	''' comparing it with 1.
	''' </summary>
	Protected m_nAutoSubtractBaseline As Integer
	Protected m_nAxis As GlobAutom.AxisEnum
	''' <summary>
	''' Offsets used when alignment is Manual. They are set and read by axis index, 1 for X and 2
	''' for Y.
	''' </summary>
	Protected m_dManualX As Double
	Protected m_dManualY As Double
	''' <summary>
	''' Cursor position cached from the supervisor. Calc refreshes it only when alignment is
	''' Cursors, and both GetOffsets overloads also fall back to it for an alignment value they
	''' don't recognise.
	''' </summary>
	Protected m_dDefaultCursorX As Double
	Protected m_dDefaultCursorY As Double
	Protected m_nProfileType As ProfileType
	Protected m_nMeasurementLimits As GlobAutom.MeasurementLimitsEnum
	Protected m_nModulationMode As GlobAutom.ModulationModeEnum
	
	''' <summary>
	''' Shared state filled by GetPlotData and consumed straight after by the fit in Calc, so it
	''' only matches the settings of the latest Calc call.
	''' </summary>
	Protected mPlotData(,) As Double
	
	Protected mSupervisor As ControlPanel
	
	''' <summary>
	''' With these defaults, a fresh object fits an X-axis Line profile over the full
	''' frame, aligned to the default cursors, with baseline subtraction and Best modulation.
	''' </summary>
	Sub New(ByVal supervisor As ControlPanel)
		MyBase.New()
		
		mSupervisor = supervisor
		
		'initialize to defaults
		m_nAlignTo = GlobAutom.AlignToEnum.Cursors
		m_nAutoSubtractBaseline = 1
		m_nAxis = GlobAutom.AxisEnum.X
		m_dManualX = 0
		m_dManualY = 0
		m_dDefaultCursorX = 0
		m_dDefaultCursorY = 0
		m_nProfileType = ProfileType.Line
		m_nMeasurementLimits = GlobAutom.MeasurementLimitsEnum.FullFrame
		m_nModulationMode = GlobAutom.ModulationModeEnum.Best
		
	End Sub
	''' <summary>
	''' Only stores the reference. AutomationObj.UpdateFrame calls this after it has taken the new
	''' frame's reader lock.
	''' </summary>
	Public Sub UpdateFrame(ByVal frame As Video.VideoFrame)
		
		Try
			mFrame = frame
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "UpdateFrame 0")
			End If
		End Try
	End Sub
	
	Public Function GetAlignTo() As Integer
		
		GetAlignTo = m_nAlignTo
		
	End Function
	
	''' <summary>
	''' Setters return 0 on success because a VB function whose result is never assigned returns its
	''' type's default. Out-of-range input returns AutomationParamError and leaves the setting
	''' unchanged; for example, SetAlignTo(4) returns -900001 and the alignment stays as it was.
	''' </summary>
	Public Function SetAlignTo(ByVal nValue As Integer) As Integer
		
		If nValue < 0 Or nValue > 3 Then
			SetAlignTo = GlobAutom.AutomationParamError
			Exit Function
		End If
		
		m_nAlignTo = nValue
		
	End Function
	
	Public Function GetAutoSubtractBaseline() As Integer
		
		GetAutoSubtractBaseline = m_nAutoSubtractBaseline
		
	End Function
	
	''' <summary>
	''' Only 0 and 1 are accepted, so 2 returns AutomationParamError rather than being treated as
	''' on.
	''' </summary>
	Public Function SetAutoSubtractBaseline(ByVal nValue As Integer) As Integer
		
		If nValue < 0 Or nValue > 1 Then
			SetAutoSubtractBaseline = GlobAutom.AutomationParamError
			Exit Function
		End If
		
		m_nAutoSubtractBaseline = nValue
		
	End Function
	
	Public Function GetAxis() As Integer
		
		GetAxis = m_nAxis
		
	End Function
	
	Public Function SetAxis(ByVal nValue As Integer) As Integer
		
		If nValue < 0 Or nValue > 3 Then
			SetAxis = GlobAutom.AutomationParamError
			Exit Function
		End If
		
		m_nAxis = nValue
		
	End Function
	
	''' <summary>
	''' The axis index here is 1 for X and 2 for Y, unlike AxisEnum where X is 0. Any other index
	''' returns AutomationParamError as a Double.
	''' </summary>
	Public Function GetManualAlignment(ByVal nAxis As Integer) As Double
		
		Dim dValue As Double
		dValue = 0
		
		If nAxis = 1 Then
			dValue = m_dManualX
		ElseIf nAxis = 2 Then 
			dValue = m_dManualY
		Else
			GetManualAlignment = GlobAutom.AutomationParamError
			Exit Function
		End If
		
		GetManualAlignment = dValue
		
	End Function
	
	''' <summary>
	''' Unlike the other setters, this one assigns AutomationNoError explicitly on success.
	''' GaussSetManualAlignment converts the Double result back to Integer.
	''' </summary>
	Public Function SetManualAlignment(ByVal nAxis As Integer, ByVal dValue As Double) As Double
		
		If nAxis = 1 Then
			m_dManualX = dValue
		ElseIf nAxis = 2 Then 
			m_dManualY = dValue
		Else
			SetManualAlignment = GlobAutom.AutomationParamError
			Exit Function
		End If
		
		SetManualAlignment = GlobAutom.AutomationNoError
		
	End Function
	
	Public Function GetProfileType() As Integer
		
		GetProfileType = m_nProfileType
		
	End Function
	
	''' <summary>
	''' Accepts 0 and 1 only and stores the value as a ProfileType. GetPlotData builds a profile
	''' only for Line and Sum, and fails for any other type.
	''' </summary>
	Public Function SetProfileType(ByVal nValue As Integer) As Integer
		
		If nValue < 0 Or nValue > 1 Then
			SetProfileType = GlobAutom.AutomationParamError
			Exit Function
		End If
		
		m_nProfileType = nValue
		
	End Function
	
	Public Function GetMeasurementLimits() As Integer
		
		GetMeasurementLimits = m_nMeasurementLimits
		
	End Function
	
	Public Function SetMeasurementLimits(ByVal nValue As Integer) As Integer
		
		If nValue < 0 Or nValue > 1 Then
			SetMeasurementLimits = GlobAutom.AutomationParamError
			Exit Function
		End If
		
		m_nMeasurementLimits = nValue
		
	End Function
	
	Public Function GetModulationMode() As Integer
		
		GetModulationMode = m_nModulationMode
		
	End Function
	
	Public Function SetModulationMode(ByVal nValue As Integer) As Integer
		
		If nValue < 0 Or nValue > 1 Then
			SetModulationMode = GlobAutom.AutomationParamError
			Exit Function
		End If
		
		m_nModulationMode = nValue
		
	End Function
	
	''' <summary>
	''' Maps a GaussReadoutsEnum index to its getter. Each getter runs a full Calc, so reading all
	''' seven results fits the profile seven times, and settings changed between reads apply to the
	''' later reads. An index such as 7 or -1 returns AutomationParamError.
	''' </summary>
	Public Function GetReadout(ByVal nReadout As Integer) As Double
		
		Dim dReturn As Double
		dReturn = 0
		
		If nReadout = 0 Then 
			dReturn = GetReadoutsw()
		ElseIf nReadout = 1 Then 
			dReturn = GetReadouts2w()
		ElseIf nReadout = 2 Then 
			dReturn = GetReadoutsFWHM()
		ElseIf nReadout = 3 Then 
			dReturn = GetReadoutsCorrelation()
		ElseIf nReadout = 4 Then 
			dReturn = GetReadoutsPeakHeight()
		ElseIf nReadout = 5 Then 
			dReturn = GetReadoutsPeakPeakToAverage()
		ElseIf nReadout = 6 Then
			dReturn = GetReadoutsModulation()
		Else
			GetReadout = GlobAutom.AutomationParamError
			Exit Function
		End If
		
		GetReadout = dReturn
		
	End Function
	
	''' <summary>
	''' Every readout getter follows this pattern: a Nothing result from Calc, or any exception,
	''' yields AutomationGeneralError (-900000) in place of the value.
	''' </summary>
	Public Function GetReadoutsw() As Double
		Dim gaussResults As Video.OneDGaussianResults
		
		Try
			gaussResults = Calc(mFrame)
			
			If IsNothing(gaussResults) Then
				GetReadoutsw = GlobAutom.AutomationGeneralError
				Exit Function
			End If
			
			GetReadoutsw = gaussResults.w
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GetReadoutsw 0")
			End If
			GetReadoutsw = GlobAutom.AutomationGeneralError
		End Try
		
	End Function
	
	
	Public Function GetReadouts2w() As Double
		Dim gaussResults As Video.OneDGaussianResults
		
		Try
			gaussResults = Calc(mFrame)
			
			If IsNothing(gaussResults) Then
				GetReadouts2w = GlobAutom.AutomationGeneralError
				Exit Function
			End If
			
			GetReadouts2w = gaussResults.w2
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GetReadoutsw 0")
			End If
			GetReadouts2w = GlobAutom.AutomationGeneralError
		End Try
		
	End Function
	
	Public Function GetReadoutsFWHM() As Double
		Dim gaussResults As Video.OneDGaussianResults
		
		Try
			gaussResults = Calc(mFrame)
			
			If IsNothing(gaussResults) Then
				GetReadoutsFWHM = GlobAutom.AutomationGeneralError
				Exit Function
			End If
			
			GetReadoutsFWHM = gaussResults.fwhm
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GetReadoutsw 0")
			End If
			GetReadoutsFWHM = GlobAutom.AutomationGeneralError
		End Try
		
	End Function
	
	Public Function GetReadoutsCorrelation() As Double
		Dim gaussResults As Video.OneDGaussianResults
		
		Try
			gaussResults = Calc(mFrame)
			
			If IsNothing(gaussResults) Then
				GetReadoutsCorrelation = GlobAutom.AutomationGeneralError
				Exit Function
			End If
			
			GetReadoutsCorrelation = gaussResults.Correlation
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GetReadoutsw 0")
			End If
			GetReadoutsCorrelation = GlobAutom.AutomationGeneralError
		End Try
		
	End Function
	
	Public Function GetReadoutsPeakHeight() As Double
		Dim gaussResults As Video.OneDGaussianResults
		
		Try
			gaussResults = Calc(mFrame)
			
			If IsNothing(gaussResults) Then
				GetReadoutsPeakHeight = GlobAutom.AutomationGeneralError
				Exit Function
			End If
			
			GetReadoutsPeakHeight = gaussResults.PeakHeight
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GetReadoutsw 0")
			End If
			GetReadoutsPeakHeight = GlobAutom.AutomationGeneralError
		End Try
		
	End Function
	
	Public Function GetReadoutsPeakPeakToAverage() As Double
		Dim gaussResults As Video.OneDGaussianResults
		
		Try
			gaussResults = Calc(mFrame)
			
			If IsNothing(gaussResults) Then
				GetReadoutsPeakPeakToAverage = GlobAutom.AutomationGeneralError
				Exit Function
			End If
			
			GetReadoutsPeakPeakToAverage = gaussResults.PeakToAverage
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GetReadoutsw 0")
			End If
			GetReadoutsPeakPeakToAverage = GlobAutom.AutomationGeneralError
		End Try
		
	End Function

	Public Function GetReadoutsModulation() As Double
		Dim gaussResults As Video.OneDGaussianResults

		Try
			gaussResults = Calc(mFrame)

			If IsNothing(gaussResults) Then
				GetReadoutsModulation = GlobAutom.AutomationGeneralError
				Exit Function
			End If

			GetReadoutsModulation = gaussResults.Modulation
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GetReadoutsw 0")
			End If
			GetReadoutsModulation = GlobAutom.AutomationGeneralError
		End Try

	End Function

	''' <summary>
	''' Fits a Gaussian to a profile of the given frame using the stored settings. Returns Nothing
	''' when the profile can't be built or anything throws. The steps run in a fixed order: resolve
	''' the axis, get the aperture, refresh the cursors, build mPlotData, compute the alignment
	''' offsets, pick the modulation type, then fit over either the aperture or the whole frame.
	''' </summary>
	Public Function Calc(ByVal frame As Video.VideoFrame) As Video.OneDGaussianResults
		
		Dim offsetX As Double
		Dim offsetY As Double
		Dim autoSubtractBaseline As Boolean
		Dim modType As ModulationTypeEnum
		Dim dPercent As Double
		Dim nCrossMode As Integer
		Dim profileAxis As Axis
		Dim ok As Boolean
		Dim gaussResults As Video.OneDGaussianResults
		Dim zoomCrossMode As Boolean
		
		Try
			
			nCrossMode = 0
			zoomCrossMode = False
			
			profileAxis = GetCurrentAxis(m_nAxis)
			dPercent = 0
			autoSubtractBaseline = (m_nAutoSubtractBaseline = 1)
			
			Dim aper As Aperture.ApertureBase
			aper = mSupervisor.RegionOfInterest.GetAperture(frame)
			
			' The cursor cache has to be refreshed before GetPlotData and GetOffsets run, because
			' both read it when alignment is Cursors.
			If m_nAlignTo = GlobAutom.AlignToEnum.Cursors Then
				mSupervisor.GetDefaultCursors(m_dDefaultCursorX, m_dDefaultCursorY)
			End If
			
			' Fills mPlotData, which the fit below takes as input. A False result means an
			' unsupported profile type or a caught exception.
			ok = GetPlotData(frame)
			If Not ok Then
				Calc = Nothing
				Exit Function
			End If
			
			' Offsets are only computed for Line profiles. For Sum they are passed to the fit as
			' 0, the default of an unassigned Double.
			If m_nProfileType = ProfileType.Line Then 
				' The offsets come from the same source the fit uses: the aperture under ROI
				' limits, and the whole frame otherwise.
				If m_nMeasurementLimits = GlobAutom.MeasurementLimitsEnum.ROI Then 
					Call GetOffsets(aper, offsetX, offsetY)
				Else
					Call GetOffsets(frame, offsetX, offsetY)
				End If
			End If
			
			' Any stored value other than Best, including Worst, becomes ModulationTypeEnum.Worst.
			If m_nModulationMode = GlobAutom.ModulationModeEnum.Best Then 
				modType = ModulationTypeEnum.Best
			Else
				modType = ModulationTypeEnum.Worst
			End If
			
			' This is the same ROI or full-frame choice GetPlotData makes, so the profile and the
			' fit cover the same area.
			If m_nMeasurementLimits = GlobAutom.MeasurementLimitsEnum.ROI Then 
				gaussResults = aper.GetOneDGaussian(mPlotData, profileAxis, m_nProfileType, offsetX, offsetY, modType, dPercent, autoSubtractBaseline)
			Else
				gaussResults = frame.GetOneDGaussian(mPlotData, profileAxis, m_nProfileType, offsetX, offsetY, modType, dPercent, autoSubtractBaseline)
			End If
			
			Calc = gaussResults
			
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "Calc 0")
			End If
			Calc = Nothing
		End Try
		
	End Function
	
	''' <summary>
	''' Builds the profile for the current axis into mPlotData and reports whether it succeeded. For
	''' any other profile type, mPlotData is cleared and False is returned.
	''' </summary>
	Protected Function GetPlotData(ByVal frame As Video.VideoFrame) As Boolean
		
		Dim offsetX As Double
		Dim offsetY As Double
		Dim profileAxis As Axis
		
		Try
			
			Dim aper As Aperture.ApertureBase
			aper = mSupervisor.RegionOfInterest.GetAperture(frame)
			
			profileAxis = GetCurrentAxis(m_nAxis)
			
			If m_nProfileType = ProfileType.Line Then 
				GetOffsets(aper, offsetX, offsetY)
				
				If m_nMeasurementLimits = GlobAutom.MeasurementLimitsEnum.ROI Then 
					mPlotData = aper.GetLineProfile(profileAxis, offsetX, offsetY)
				Else
					GetOffsets(frame, offsetX, offsetY)
					mPlotData = frame.GetLineProfile(profileAxis, offsetX, offsetY)
				End If
				
			ElseIf m_nProfileType = ProfileType.Sum Then 
				
				If m_nMeasurementLimits = GlobAutom.MeasurementLimitsEnum.ROI Then 
					' Sum profiles take only the axis, with no alignment offsets.
					mPlotData = aper.GetSumProfile(profileAxis)
				Else
					mPlotData = frame.GetSumProfile(profileAxis)
				End If
				
			Else
				mPlotData = Nothing
				GetPlotData = False
				Exit Function
			End If
			
			GetPlotData = True
			Exit Function
			
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GetPlotData 1")
			End If
			GetPlotData = False
		End Try
		
	End Function
	
	''' <summary>
	''' Values outside the enum fall through to the initial Axis.X, so an unknown axis behaves like
	''' X.
	''' </summary>
	Public Function GetCurrentAxis(ByVal nAxis As GlobAutom.AxisEnum) As Axis
		
		GetCurrentAxis = Axis.X
		
		If nAxis = GlobAutom.AxisEnum.X Then 
			GetCurrentAxis = Axis.X
		ElseIf nAxis = GlobAutom.AxisEnum.Y Then 
			GetCurrentAxis = Axis.Y
		ElseIf nAxis = GlobAutom.AxisEnum.Major Then 
			GetCurrentAxis = Axis.EllipseMajor
		ElseIf nAxis = GlobAutom.AxisEnum.Minor Then 
			GetCurrentAxis = Axis.EllipseMinor
		End If
		
	End Function
	
	''' <summary>
	''' Resolves the alignment point from the stored AlignTo setting, measuring the centroid or peak
	''' on the whole frame. An AlignTo outside the enum falls back to the cached cursors.
	''' </summary>
	Public Sub GetOffsets(ByVal frame As Video.VideoFrame, ByRef ofx As Double, ByRef ofy As Double)
		
		If m_nAlignTo = GlobAutom.AlignToEnum.Cursors Then 
			ofx = m_dDefaultCursorX
			ofy = m_dDefaultCursorY
			
		ElseIf m_nAlignTo = GlobAutom.AlignToEnum.Centroid Then 
			
			ofx = frame.GetCentroidLocation(Axis.X, 0.007)
			ofy = frame.GetCentroidLocation(Axis.Y, 0.007)
			
		ElseIf m_nAlignTo = GlobAutom.AlignToEnum.Peak Then 
			
			ofx = frame.GetPeakLocation(Axis.X)
			ofy = frame.GetPeakLocation(Axis.Y)
			
		ElseIf m_nAlignTo = GlobAutom.AlignToEnum.Manual Then 
			
			ofx = m_dManualX
			ofy = m_dManualY
			
		Else
			
			ofx = m_dDefaultCursorX
			ofy = m_dDefaultCursorY
		End If
		
	End Sub
	
	''' <summary>
	''' Makes the same choice as the frame overload but measures the centroid and peak within the
	''' aperture. Cursors and Manual give identical results in both overloads.
	''' </summary>
	Public Sub GetOffsets(ByVal region As Aperture.ApertureBase, ByRef ofx As Double, ByRef ofy As Double)
		
		If m_nAlignTo = GlobAutom.AlignToEnum.Cursors Then 
			ofx = m_dDefaultCursorX
			ofy = m_dDefaultCursorY
			
		ElseIf m_nAlignTo = GlobAutom.AlignToEnum.Centroid Then 
			
			ofx = region.GetCentroidLocation(Axis.X, 0.007)
			ofy = region.GetCentroidLocation(Axis.Y, 0.007)
			
		ElseIf m_nAlignTo = GlobAutom.AlignToEnum.Peak Then 
			
			ofx = region.GetPeakLocation(Axis.X)
			ofy = region.GetPeakLocation(Axis.Y)
			
		ElseIf m_nAlignTo = GlobAutom.AlignToEnum.Manual Then 
			
			ofx = m_dManualX
			ofy = m_dManualY
			
		Else
			
			ofx = m_dDefaultCursorX
			ofy = m_dDefaultCursorY
		End If
		
	End Sub
	
End Class
''' <summary>
''' Automation entry point. It keeps the current frame and its reader lock, plus a frame-lock flag
''' guarded by a mutex. It forwards every Gauss call to one AutomationGaussian and turns any
''' exception into AutomationGeneralError, so callers get a code rather than an exception.
''' </summary>
Friend Class AutomationObj
	
	Protected mFrame As Video.VideoFrame
	
	''' <summary>
	''' Unnamed mutex created by the constructor, so it is local to this process; it guards
	''' mnFrameLocked.
	''' </summary>
	Protected mLockMutex As System.Threading.Mutex
	''' <summary>
	''' 1 after a successful LockFrame and 0 after a successful UnlockFrame; IsLocked reads it.
	''' </summary>
	Protected mnFrameLocked As Integer
	
	Protected mAutomGaussian As AutomationGaussian
	
	Protected mSupervisor As ControlPanel
	
	Public Sub New(ByVal supervisor As ControlPanel)
		
		mSupervisor = supervisor
		mLockMutex = New System.Threading.Mutex
		mnFrameLocked = 0
		mAutomGaussian = New AutomationGaussian(supervisor)
		
	End Sub
	
	''' <summary>
	''' The new frame's reader lock is taken before the old one is released and before mFrame
	''' changes. Passing the frame that is already stored does nothing, so repeated updates with one
	''' frame don't stack locks.
	''' </summary>
	Public Sub UpdateFrame(ByVal frame As Video.VideoFrame)
		
		Try
			If Not (frame Is mFrame) Then
				
				' A timeout of 0 means no waiting. If this call throws, the catch logs it, and
				' mFrame and the Gaussian object keep the previous frame.
				frame.Lock.AcquireReaderLock(0)
				If Not IsNothing(mFrame) Then
					' Checked first so that no release is attempted for a lock that isn't held.
					If mFrame.Lock.IsReaderLockHeld Then
						mFrame.Lock.ReleaseReaderLock()
					End If
				End If
				
				mFrame = frame
				
				' Passed on only after locking, so both objects refer to the same locked frame.
				mAutomGaussian.UpdateFrame(frame)
				
			End If
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "UpdateFrame 0")
			End If
		End Try
	End Sub
	
	''' <summary>
	''' Waits at most 200 ms for the mutex. Returns 1 after setting the flag, or 0 with the flag
	''' unchanged when the wait times out.
	''' </summary>
	Public Function LockFrame() As Integer
		
		If mLockMutex.WaitOne(200, False) Then
			mnFrameLocked = 1
			mLockMutex.ReleaseMutex()
			LockFrame = 1
			
			Exit Function
		Else
			'Mutex may have been abandoned, safe to continue
			If (LogErrors And LogMutexWaits) Then
				LogGotMutexToErrorLog("mLockMutex", True, Me, "LockFrame")
			End If
		End If
		
		LockFrame = 0
		
	End Function
	
	''' <summary>
	''' Mirrors LockFrame: clears the flag under the mutex and returns 1, or returns 0 on timeout.
	''' </summary>
	Public Function UnlockFrame() As Integer
		
		If mLockMutex.WaitOne(200, False) Then
			mnFrameLocked = 0
			mLockMutex.ReleaseMutex()
			UnlockFrame = 1
			Exit Function
		Else
			'Mutex may have been abandoned, safe to continue
			If (LogErrors And LogMutexWaits) Then
				LogGotMutexToErrorLog("mLockMutex", True, Me, "UnlockFrame")
			End If
		End If
		
		UnlockFrame = 0
	End Function
	
	''' <summary>
	''' Returns the flag read under the mutex. If the 200 ms wait fails, the flag is read without
	''' the mutex, so the result is still 0 or 1 and never an error code.
	''' </summary>
	Public Function IsLocked() As Integer
		
		Dim nLockState As Integer
		
		If mLockMutex.WaitOne(200, False) Then
			nLockState = mnFrameLocked
			mLockMutex.ReleaseMutex()
			IsLocked = nLockState
		Else
			'even though the mutex could not be obtained, it is always safe to read nLockState
			'
			'Mutex may have been abandoned, safe to signal error
			If (LogErrors And LogMutexWaits) Then
				LogGotMutexToErrorLog("mLockMutex", True, Me, "IsLocked")
			End If
			IsLocked = mnFrameLocked
		End If
	End Function
	
	''' <summary>
	''' Returns 0 before any frame has been stored, and the frame's SerialNumber otherwise. Returns
	''' AutomationGeneralError if reading the number throws.
	''' </summary>
	Public Function GetFrameNumber() As Integer
		
		Dim nFrameNum As Integer
		nFrameNum = 0
		
		If IsNothing(mFrame) Then
			GetFrameNumber = 0
			Exit Function
		End If
		
		Try
			nFrameNum = mFrame.SerialNumber
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GetFrameNumber 0")
			End If
			GetFrameNumber = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GetFrameNumber = nFrameNum
		
	End Function
	
	''' <summary>
	''' All the Gauss wrappers share this shape. They call AutomationGaussian and, on any exception,
	''' log it and return AutomationGeneralError. Otherwise they pass its result through unchanged,
	''' including AutomationParamError.
	''' </summary>
	Public Function GaussGetAlignTo() As Integer
		
		Dim nValue As Integer
		nValue = 0
		
		Try
			nValue = mAutomGaussian.GetAlignTo()
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussGetAlignTo 0")
			End If
			GaussGetAlignTo = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussGetAlignTo = nValue
		
	End Function

	
	''' <summary>
	''' Success returns 0 because SetAlignTo leaves its result unassigned.
	''' </summary>
	Public Function GaussSetAlignTo(ByVal nValue As Integer) As Integer
		
		Dim nReturn As Integer
		nReturn = 0
		
		Try
			nReturn = mAutomGaussian.SetAlignTo(nValue)
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussSetAlignTo 0")
			End If
			GaussSetAlignTo = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussSetAlignTo = nReturn
		
	End Function
	
	Public Function GaussGetAutoSubtractBaseline() As Integer
		
		Dim nValue As Integer
		nValue = 0
		
		Try
			nValue = mAutomGaussian.GetAutoSubtractBaseline()
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussGetAutoSubtractBaseline 0")
			End If
			GaussGetAutoSubtractBaseline = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussGetAutoSubtractBaseline = nValue
		
	End Function

	
	Public Function GaussSetAutoSubtractBaseline(ByVal nValue As Integer) As Integer
		
		Dim nReturn As Integer
		nReturn = 0
		
		Try
			nReturn = mAutomGaussian.SetAutoSubtractBaseline(nValue)
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussSetAutoSubtractBaseline 0")
			End If
			GaussSetAutoSubtractBaseline = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussSetAutoSubtractBaseline = nReturn
		
	End Function
	
	Public Function GaussGetAxis() As Integer
		
		Dim nValue As Integer
		nValue = 0
		
		Try
			nValue = mAutomGaussian.GetAxis()
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussGetAxis 0")
			End If
			GaussGetAxis = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussGetAxis = nValue
		
	End Function
	
	Public Function GaussSetAxis(ByVal nValue As Integer) As Integer
		
		Dim nReturn As Integer
		nReturn = 0
		
		Try
			nReturn = mAutomGaussian.SetAxis(nValue)
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussSetAxis 0")
			End If
			GaussSetAxis = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussSetAxis = nReturn
		
	End Function
	
	''' <summary>
	''' The Double AutomationParamError returned for an axis other than 1 or 2 passes through as the
	''' value, so callers compare the result with -900001.
	''' </summary>
	Public Function GaussGetManualAlignment(ByVal nAxis As Integer) As Double
		
		Dim dValue As Double
		dValue = 0
		
		Try
			dValue = mAutomGaussian.GetManualAlignment(nAxis)
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussGetManualAlignment 0")
			End If
			GaussGetManualAlignment = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussGetManualAlignment = dValue
		
	End Function
	
	''' <summary>
	''' CInt converts the Double status back to Integer. AutomationNoError and AutomationParamError
	''' are whole numbers, so the conversion keeps them exact.
	''' </summary>
	Public Function GaussSetManualAlignment(ByVal nAxis As Integer, ByVal dValue As Double) As Integer
		
		Dim nReturn As Integer
		nReturn = 0
		
		Try
			nReturn = CInt(mAutomGaussian.SetManualAlignment(nAxis, dValue))
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussSetManualAlignment 0")
			End If
			GaussSetManualAlignment = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussSetManualAlignment = nReturn
		
	End Function
	
	Public Function GaussGetProfileType() As Integer
		
		Dim nValue As Integer
		nValue = 0
		
		Try
			nValue = mAutomGaussian.GetProfileType()
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussGetProfileType 0")
			End If
			GaussGetProfileType = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussGetProfileType = nValue
		
	End Function
	
	Public Function GaussSetProfileType(ByVal nValue As Integer) As Integer
		
		Dim nReturn As Integer
		nReturn = 0
		
		Try
			nReturn = mAutomGaussian.SetProfileType(nValue)
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussSetProfileType 0")
			End If
			GaussSetProfileType = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussSetProfileType = nReturn
		
	End Function
	
	Public Function GaussGetMeasurementLimits() As Integer
		
		Dim nValue As Integer
		nValue = 0
		
		Try
			nValue = mAutomGaussian.GetMeasurementLimits()
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussGetMeasurementLimits 0")
			End If
			GaussGetMeasurementLimits = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussGetMeasurementLimits = nValue
		
	End Function
	
	Public Function GaussSetMeasurementLimits(ByVal nValue As Integer) As Integer
		
		Dim nReturn As Integer
		nReturn = 0
		
		Try
			nReturn = mAutomGaussian.SetMeasurementLimits(nValue)
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussSetMeasurementLimits 0")
			End If
			GaussSetMeasurementLimits = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussSetMeasurementLimits = nReturn
		
	End Function
	
	Public Function GaussGetModulationMode() As Integer
		
		Dim nValue As Integer
		nValue = 0
		
		Try
			nValue = mAutomGaussian.GetModulationMode()
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussGetModulationMode 0")
			End If
			GaussGetModulationMode = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussGetModulationMode = nValue
		
	End Function
	
	Public Function GaussSetModulationMode(ByVal nValue As Integer) As Integer
		
		Dim nReturn As Integer
		nReturn = 0
		
		Try
			nReturn = mAutomGaussian.SetModulationMode(nValue)
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussSetModulationMode 0")
			End If
			GaussSetModulationMode = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussSetModulationMode = nReturn
		
	End Function
	
	''' <summary>
	''' Each call triggers a new fit on the current frame. The result is the readout,
	''' AutomationParamError for an index outside 0 to 6, or AutomationGeneralError when the fit
	''' fails.
	''' </summary>
	Public Function GaussGetReadout(ByVal nReadout As Integer) As Double
		
		Dim dValue As Double
		dValue = 0
		
		Try
			dValue = mAutomGaussian.GetReadout(nReadout)
		Catch excep As Exception
			If (LogErrors And LogExceptions) Then
				LogExceptionToErrorLog(excep, Me, "GaussGetReadout 0")
			End If
			GaussGetReadout = GlobAutom.AutomationGeneralError
			Exit Function
		End Try
		
		GaussGetReadout = dValue
		
	End Function
	
End Class
