' Holds part of the main window: layout and limit constants, charger and database state, Windows
' Forms timers, menu items and delegate fields. The constructor builds the controls first, then
' stores the charger, starts with an empty status and opens the database for the current operator
' type. It points both the folder box and algPath at the start folder, binds the delegate fields
' to their handlers and attaches the Load and Closing handlers, so the remaining set-up runs only
' when the form loads.
Imports TorvaNo.Communications
Imports System.Threading
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports TorvaNo.Communications.Utility
Imports TorvaNo.Utility.AbstractXmlIO
Imports TorvaNo.Data
Imports System.Data.SqlClient
Imports DeltaQDB

<CLSCompliant(False)> _
Partial Public Class MainDialog
    Inherits System.Windows.Forms.Form

    Private Const LISTALGBOX_X As Integer = 252
    Private Const LISTALGBOX_Y As Integer = 173

    Private Const TEXTINFOPOS_X As Integer = 6
    Private Const TEXTINFOPOS_Y As Integer = 141

    Private Const REFRESH_INTERVAL As Integer = 1000
    Private Const MAX_CHARGER_SLOTS As Integer = 10
    Private Const MAX_SIZE_SINGLE_ALG As Integer = 1040

    Private algPath As String
    ''' <summary>
    ''' Starts True, as the Filtered item of Options > Battery Voltage Display starts checked.
    ''' </summary>
    Private m_bVoltFiltered As Boolean = True

    Private m_binLog As BinaryLogging
    Private m_iconList As ImageList
    Private m_logoList As ImageList
    Private m_largeDisplay As SuperSizeView

    Private m_nCounter As Integer
    Private strAlgUploadDef As String
    Private nSetDefAlgIdAsync As Integer
    Private bAlgUploadDef As Boolean

    Private m_bCtrlChargerDown As Boolean
    Private m_bChargerAll As Boolean
    Private m_bCtrlAlgorithmDown As Boolean
    Private m_bAlgorithmAll As Boolean

    Private m_nTopChargeEvent As Integer
    Private m_nTopSystemEvent As Integer

    Private m_db As QuiQClubDataBase
    Private m_bSeparateViews As Boolean
    Private m_topLeftView As Point
    Private m_sizeView As Size
    Private m_wrongkeyDetected As Boolean

    Private m_bSetDefaultAlg As Boolean


    Private lastStatus As ChargerStatus

    Private WithEvents statusApp As ChargerStatusApp

    Friend WithEvents timerAlg As System.Windows.Forms.Timer
    Friend WithEvents bgwDatabase As BackgroundWorker

    Friend WithEvents timerDummy As System.Windows.Forms.Timer
    Private WithEvents programmerApp As ProgrammerApp
    Friend WithEvents lbSystemEventNum As System.Windows.Forms.Label
    Friend WithEvents UploadChargeEventsToolStripMenuItem As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoUploadDBToolStripMenuItem As Global.System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManualUploadDBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private components As System.ComponentModel.IContainer

    Friend WithEvents timerStatus As System.Windows.Forms.Timer
    Friend WithEvents hlpPopUp As HelpProvider

    Public Event NewChargerStatusValues As NewChargerStatusValuesEventHandler

    ''' <summary>
    ''' This field and the next two delegate fields are each bound once in the constructor, to
    ''' UploadToDeltaQDBToolStripMenuItem_Click, UpdateProgressBar and DeltaQDBJobCompleted
    ''' respectively.
    ''' </summary>
    Private uploadChargeEventDelegate As DelegateUploadChargeEvent
    Private delegatedUpdateVal As Integer
    Private delegatedStatusVal As String
    Private updateDelegate As DelegateUpdateProgressBar
    Private programmingCompletedDelegate As DelegateProgrammingCompleted

    Public Shared ReadOnly Property IsRenviFen() As Boolean
        Get
            ' Fixed at False and Shared, so its result never depends on any instance state.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Plain read and write of m_bSetDefaultAlg with no checks; it reads False until something sets
    ''' it, as a Boolean field starts False.
    ''' </summary>
    Public Property DoSetDefaultAlg() As Boolean
        Get
            Return m_bSetDefaultAlg
        End Get
        Set(value As Boolean)
            m_bSetDefaultAlg = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the main window for the charger found at start-up. startDir, from -STARTDIR, is the
    ''' folder the algorithm files are listed from. The window's own set-up runs on Load.
    ''' </summary>
    Public Sub New(ByVal chgr As AbstractCharger, ByVal startDir As String)
        InitializeComponent()
        charger = chgr
        ' Gives lastStatus a fresh ChargerStatus, so it is not Nothing before any status has been
        ' read.
        lastStatus = New ChargerStatus
        InitDatabase(PassEncryption.OperatorType)
        ' The same startDir fills both the folder box and algPath, taken as given with no check.
        txtFolder.Text = startDir
        algPath = startDir

        updateDelegate = AddressOf UpdateProgressBar
        uploadChargeEventDelegate = AddressOf UploadToDeltaQDBToolStripMenuItem_Click
        programmingCompletedDelegate = AddressOf DeltaQDBJobCompleted
        ' Attached here with AddHandler rather than Handles, so frmProgram_Load runs when the form
        ' loads, after this constructor has finished.
        AddHandler Load, AddressOf frmProgram_Load
        AddHandler Closing, AddressOf frmProgram_Closing
    End Sub

End Class
