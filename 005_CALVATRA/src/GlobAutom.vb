Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module GlobAutom
	'General Error code numbers
	Public Const AutomationNoError As Integer = 0
	Public Const AutomationGeneralError As Integer = -900000
	Public Const AutomationParamError As Integer = -900001
	
	'**********************************************************************************
	'*	Gaussian parameters start here
	'*
	'**********************************************************************************

	'Gaussian Axis Parameters
	Public Enum AxisEnum
		''' <summary>
		''' SetAxis accepts exactly 0 to 3, and GetCurrentAxis maps each of these values to a
		''' profile axis.
		''' </summary>
		X = 0
		Y = 1
		Major = 2
		Minor = 3
	End Enum
	
	'Gaussian Align To parameters
	Public Enum AlignToEnum
		Cursors = 0
		Centroid = 1
		Peak = 2
		Manual = 3
	End Enum
	
	'Gaussian Measurement Limits parameters
	Public Enum MeasurementLimitsEnum
		ROI
		FullFrame
	End Enum
	
	Public Enum ModulationModeEnum
		Worst
		Best
	End Enum

	'Gaussian Readout names
	Public Enum GaussReadoutsEnum
		''' <summary>
		''' The implicit values 0 to 6 are the nReadout indexes that GetReadout dispatches on.
		''' </summary>
		w
		w2
		FWHM
		Correlation
		PeakHeight
		PeakToAverage
		Modulation
	End Enum
	
End Module
