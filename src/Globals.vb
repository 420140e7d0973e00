Imports Localization.SDLocalization
Imports VSDSupport
Imports System.Runtime.InteropServices
Imports System.Data.OleDb

''' <summary>
''' Shared session state. Globals with no initializer stay Nothing until FXGEN.init creates them.
''' </summary>
Module globals


    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer
    Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
    Public Const SW_HIDE = 0 'Verbergt het window
    Public Const SW_SHOW = 5 'Toont het window


    Public frmMain As frm_Main
    Public messages As MsgTexts
    Public Icons As IconSet

    Public currentLibraryPath As String = ""
    Public currentLibrary As VSDSupport.EffectLibrary
    Public currentEffect As Shell ' current effect description
    Public currentPattern As Pattern ' current Pattern
    Public behaviorsArray As ArrayList 'array con le 30 particle da caricare all'avvio
    ''' <summary>
    ''' Positions in this list are passed as particle indexes to pm.GetParticleColorsUsed, so its
    ''' order must match the particle manager's.
    ''' </summary>
    Public particlesArray As ArrayList 'array con il nome di tutte le particellle trovate nell'effetto quando mi sposto in layer animation
    Public pm As ParticleManager
    Public TestingParams As TestingParameters

    ''' <summary>
    ''' Number of colour slots available; compare with the totals from scanLayersForColorIndexes.
    ''' </summary>
    Public availableColorIndexes As Integer = 16
    Public presetArray As ArrayList
    Public currentRenderer As TestViewer.RENDER_TYPE = TestViewer.RENDER_TYPE.WINDOWS_32
    Public tmpstring1 As String
    Public tmpstring2 As String
    Public EffectManagerfile As DataBasesManagement
    Public gridDataTable As DataTable
    Public SortGridDataTable As DataTable
    Public SortFile As FSManager.Sorts
    Public Const FXGEN_VERSION As String = "STANDALONE"
    Public Key As clsKey
    Public producerFrom As testing = New testing

    Public currentEMFileVersion As Object = "1.4"

    Public badCell As Infragistics.Win.UltraWinGrid.UltraGridCell

    Public cmdGetIdentity As New OleDbCommand
    Public cmdSortGetIdentity As New OleDbCommand
    Public mostRecentFiles As New MRU
    'variables for panels visibility
    Public panelsVisibility As New ArrayList
    ''' <summary>
    ''' Number of panels whose visibility is kept in panelsVisibility.
    ''' </summary>
    Public panelsNumbers As Integer = 10

    Public elementToTest As String
    'variable to manage pattern editor window
    Public patternEditorIsOpen As Boolean

End Module
