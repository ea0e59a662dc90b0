Option Strict Off
Option Explicit On
Imports System.Threading
Imports oobsclassBeamStarUSB.ldbBeamStar
Imports CALVATRA.Video
Partial Friend Class ControlPanel
	Inherits System.Windows.Forms.Form

    Friend Event UnzoomEvent As UnzoomEventEventHandler


    ''' <summary>
    ''' Field initializers such as RegionOfInterest and mAutomationObject run right after MyBase.New
    ''' and before InitializeComponent. The objects they build therefore receive a form whose
    ''' designer controls are all still Nothing.
    ''' </summary>
    Public Sub New()
        ' VB requires the base constructor call to be the first statement, so this line must stay
        ' ahead of InitializeComponent.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only an explicit Dispose passes True. When disposing is False, camera shutdown and
        ' component disposal are both skipped and only the base class cleanup runs.
        If disposing Then
            ' CloseCamera runs before the designer components are disposed, so any control it
            ' touches still exists. Moving it below components.Dispose would reverse that order.
            CloseCamera()
            ' components stays Nothing when the designer adds no container-owned components, so
            ' the check avoids calling Dispose on Nothing.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' This runs whether disposing is True or False, so the base Form's own cleanup always
        ' happens after this class's work.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' This is built during field initialization with a reference to this form, before
    ''' InitializeComponent has run. Its constructor therefore cannot rely on any control of the
    ''' panel existing yet.
    ''' </summary>
    Friend RegionOfInterest As New RegionOfInterestClass(Me)

    ''' <summary>
    ''' This holds Nothing until a frame is assigned, so readers must handle Nothing.
    ''' </summary>
    Protected mThisFrame As Video.VideoFrame
    ''' <summary>
    ''' WithEvents lets methods of this class handle the dialog's events through Handles clauses.
    ''' The dialog object is created once, together with the form.
    ''' </summary>
    Protected WithEvents mAddDlg As New AddControlObjectDialog

    ''' <summary>
    ''' This is the underlying list behind mSControlObject. Reading or writing it directly bypasses
    ''' the lock that the wrapper takes.
    ''' </summary>
    Private mControlObject As New SortedList
    ''' <summary>
    ''' SortedList.Synchronized returns a wrapper over the same list that locks each single member
    ''' call, so adds and lookups from more than one thread are serialized. Enumerating through the
    ''' wrapper is still not guarded and needs SyncLock on SyncRoot.
    ''' </summary>
    Protected mSControlObject As SortedList = SortedList.Synchronized(mControlObject)
    ''' <summary>
    ''' Like RegionOfInterest, this is constructed with Me before any designer control exists.
    ''' </summary>
    Protected mAutomationObject As New AutomationObj(Me)
    Protected mStart As ThreadStart


    ''' <summary>
    ''' This stays Nothing until a thread is created and assigned, so code that joins or checks it
    ''' must allow for Nothing.
    ''' </summary>
    Protected mThread As Thread
    ''' <summary>
    ''' The event is created unsignaled, so the first WaitOne blocks until some caller calls Set.
    ''' Each Set releases a single waiting thread, and the event then resets itself.
    ''' </summary>
    Protected mPaused As New AutoResetEvent(False)
    ''' <summary>
    ''' This plain Boolean starts True and is shared as a field across threads. It carries no lock
    ''' of its own.
    ''' </summary>
    Protected mContinueThread As Boolean = True
    Protected mPlaybackActive As Boolean = False

    ''' <summary>
    ''' With Option Strict Off and no As clause, the constant takes the type of its literal, which
    ''' is Integer.
    ''' </summary>
    Const TabPageClientHeight = 270

    ''' <summary>
    ''' This is the underlying list behind mSCursor. Direct access to it skips the wrapper's
    ''' per-call lock.
    ''' </summary>
    Private mCursor As New SortedList
    ''' <summary>
    ''' This uses the same Synchronized wrapping as mSControlObject. Single calls are locked, but
    ''' enumeration still needs SyncLock on SyncRoot.
    ''' </summary>
    Private mSCursor As SortedList = SortedList.Synchronized(mCursor)
    ''' <summary>
    ''' This cursor object exists from construction and is held apart from the cursor list.
    ''' </summary>
    Private mDefaultCursor As New XYCursor

    ''' <summary>
    ''' These are created here rather than by InitializeComponent, so they sit on no container until
    ''' code adds them to one. WithEvents still lets Handles clauses attach to them.
    ''' </summary>
    Private WithEvents mCurrentFrameIntegerTextBox As New IntegerTextBox
    Private WithEvents mPlaybackSpeedIntegerTextBox As New IntegerTextBox
    ''' <summary>
    ''' This is kept separate from mThread, so playback and the other worker can each have their own
    ''' thread reference.
    ''' </summary>
    Protected mPlaybackThread As Thread

    ''' <summary>
    ''' At class level, Dim declares a Private field, which starts at 0.
    ''' </summary>
    Dim mLastFrameIndex As Integer
    ''' <summary>
    ''' The playback speed starts at 100 until changed.
    ''' </summary>
    Private mPlaybackSpeed As Integer = 100
    ''' <summary>
    ''' Hashtable keeps no key order, unlike the SortedList fields above, and is not synchronized.
    ''' </summary>
    Protected mInitTable As New Hashtable
    ''' <summary>
    ''' This starts at 0 and is paired with mInitUnpackGleaned, which begins False.
    ''' </summary>
    Private mInitUnpackDisplayIndex As Integer
    Private mInitUnpackGleaned As Boolean = False

    Protected mReportHtml As New Report.ReportHtml
    Protected mReportText As New Report.ReportTxt
    Protected mReportSettings As New Report.strcReportSettings
    ''' <summary>
    ''' This starts False until set.
    ''' </summary>
    Protected mbReportTriggerOn As Boolean

    ''' <summary>
    ''' Both the X and Y factors start at 1, so until something sets them, the two axes share the
    ''' same neutral factor.
    ''' </summary>
    Protected mdScalingFactorX As Double = 1
    Protected mdScalingFactorY As Double = 1

    ''' <summary>
    ''' The mode starts as OpticalScalingMode.Simple.
    ''' </summary>
    Protected mOpticalScalingFactorMode As OpticalScalingMode = OpticalScalingMode.Simple
    ''' <summary>
    ''' This starts True until cleared.
    ''' </summary>
    Private mbOpticalYUpdate As Boolean = True

    ''' <summary>
    ''' The count starts at 0.
    ''' </summary>
    Protected mFramesInCycle As Integer = 0

    Private mCameraFormatImageDescription As New Report.strcImageDescription
    ''' <summary>
    ''' This starts False by language default until set.
    ''' </summary>
    Private mbCameraFormatExist As Boolean
    ''' <summary>
    ''' This string is Nothing until assigned.
    ''' </summary>
    Private mstrTmpDir27 As String

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents HideButton As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl

#End Region

End Class
