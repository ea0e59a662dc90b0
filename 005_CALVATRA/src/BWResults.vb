Imports System.Threading

Friend Module BWResults

    Public Enum UnitsTypeEnum
        Microns
        Microradians
    End Enum

    'NOTE : this function returns the internal distance in mm for the camera model.
    Public Function LaserCameraInternalDistance(ByVal model As CameraModel) As Double
        Dim dist As Double

        Select Case model
            Case CType(3, CameraModel)
                dist = 5.3
            Case CType(0, CameraModel), CType(1, CameraModel), CType(2, CameraModel), CType(4, CameraModel), CType(5, CameraModel)
                dist = 4.55
            Case Else
                dist = 1
        End Select

        Return dist
    End Function
    Public Class DXYValue
        Public X As Double
        Public Y As Double
    End Class
    Public Class BWData
        Public Centroid As New DXYValue ' mm
        Public Distance As New DXYValue ' microradians
        Public Mean As New DXYValue ' mm
        Public StdDev As New DXYValue ' mm
        Public DistanceMean As New DXYValue ' microradians
        Public LargestPtoP As New DXYValue ' microradians
    End Class
    Public Class BWLabelsToDisplay
        Public bCentroid As Boolean 'mm
        Public bDistanceFromLast As Boolean 'microradians
        Public bMeanCentroid As Boolean 'mm
        Public bStdDev As Boolean 'mm
        Public bDistanceFromMean As Boolean 'microradians
        Public bLargestPtToPt As Boolean 'microradians
    End Class

    Public Class BWLogSettings

        Public LogData As Boolean = False
        Public LogDataMutex As New Mutex
        Public LogDataStream As IO.StreamWriter
        Public LogDataStreamMutex As New Mutex
        Public NextLog As New DateTime
        ' Need to know when to update the labels when the user request a summary.
        ' So, when it is time to log a value then a new value will be appended in
        ' the file. The new value(s) needs to be read only once when a new request
        ' for a summary is issued. A summary request can come from non CALVATRA.BeamLogData() 
        ' source. So, once the logged value is extracted for a summary update in the file, 
        ' then this variable must change to false to let the CALVATRA.BeamLogData() runs an 
        ' update to the labels only when a need arises from the next start of the 
        ' CALVATRA.BeamLogData() function.
        Public bNewValueFromLastSummary As Boolean = False
        Public strLogFileFullPathName As String
        ' Need to know if the CALVATRA.BeamLogData() function has been called once. If is has been
        ' called previously at least one time then a summary was done before
        Public bLogPathInitialized As Boolean = False
        ' The log file name prefix. The name is updated each time a realtime chart is started
        ' in the Bam trac and to be consistant a simple prefix is defaulted. This formating
        ' is similar to the Bam trac.
        Public LogBWFilePrefixStr As String = "WLDefault_"
        ' nLogType comes from the LogType managed item in CALVATRA
        Public nLogType As Integer
        ' Time at which a new log session is started
        Public LogStartTime As New DateTime
        Public LogStartTimeMutex As New Mutex
        ' Current postion in the log data. Before get a new point on the log, the file is located with
        ' a StreamReader.Pos function. Then after reading a new value, then the pos function get called to
        ' check the new postion after reading. If the postion increase by one afer reading a value then
        ' the file has grown in lenght since the last reading. This informs the program that there is
        ' a new value in the file since the last reading and thus a summary must be updated.
        Public nLogProgressPos As Integer = 0

        ' This boolean is used to know when needs to take note of the log start time. The first
        ' value logged mark the relative time 0. Then the relative time of the next point is
        ' substracted from the 0 relative time and the result get stored in the log. So, the
        ' first log value will always have a 0 relative time.
        Public bFirstLogValue As Boolean = False

    End Class

    Public Class BWTrackingThreads

        Public bLimitThreadExists As Boolean = False
        Public LimitThread As Thread
        Public nLimitSleepTime As Integer

        Public bPeriodThreadExists As Boolean = False
        Public PeriodThread As Thread
        Public nPeriodSleepTime As Integer

        ' Boolean used to signal the thread to update is location in the processing loop (CPU specific)
        Public bCheckNeedToUpdateThreads As Boolean = False
    End Class
    Public Class BWRadiansDistance
        ' Distance from sensor surface to center of the imaging lens
        ' camera + laser
        Public dLaserCameraTotalDistmm As Double
        ' Distance from the user parrent point to the target (remove dead zones)
        Public dLaserCameraUserInputDistmm As Double
        'distance from laser lens to the imaging lens center
        Public dLaserCameraInternalDist As Double
    End Class

End Module
