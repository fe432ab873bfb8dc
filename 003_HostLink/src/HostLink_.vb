' Designer-generated half of a Windows Forms user control. It holds the Dispose override, the
' container for designer components, and the fields and events that the control's code shares. The
' fields cover serial port settings, network addressing, polling and timeout counters, per-group
' and per-tag arrays, and redundant server IP lists. The constructor runs InitializeComponent
' before any of this state is used.
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class HostLink_
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if disposing the component container
        ' throws.
        Try
            ' The container is only disposed on an explicit Dispose call (disposing True). It
            ' stays Nothing when the designer added no components, so the check avoids a null
            ' reference.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Always called, so the base UserControl releases its handle and child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StationPropertiesTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Status_Toolstrip As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ReStart As System.Windows.Forms.Timer
    Friend WithEvents PokeTcp As System.Windows.Forms.Timer

    Dim QueryNo As Integer
    ''' <summary>
    ''' Both menu flags start True, so the menus are enabled until code clears them.
    ''' </summary>
    Dim GroupMenuEnb As Boolean = True     'grupa main menu için
    Dim DataGridMenuEnb As Boolean = True     'tag list menüsü için
    ''' <summary>
    ''' Both names are declared As Char by the single clause.
    ''' </summary>
    Private Ayrac, AyracTime As Char

    ''' <summary>
    ''' VB gives the upper bound, not the length, so each of these group arrays holds two elements,
    ''' indices 0 and 1.
    ''' </summary>
    Dim GroupCycle(1) As Integer
    Dim GroupFirstRow(1) As Integer
    Dim first As Boolean

    Dim GroupCnt As Byte         'group queue sayısı
    Dim GroupCycCnt As Byte      'group quse sayısını tick ile bulmak için 
    Dim GroupEnable(1) As Boolean
    Dim GroupName(1) As String      ' groupname leri yazmak için
    Dim SelectNode As Byte    'treeview da hangi group ın seçli oldıgunu gosterir
    Dim RowNo_ As Integer    ' treeview da renk degistirmek icin LookUp fonksiyonu çalıstıgında degeri doldurulur
    Dim Senkron(1) As Integer      'seçili grup için sonraki roeno (GroupFirstRow ile aynı anda atanır)
    Dim SenkronBlok As Boolean   ' senkron yazım için 
    ''' <summary>
    ''' Bound 0 makes a one-element array, index 0 only.
    ''' </summary>
    Private YazVar(0) As Boolean        'Writetag deki senkron islem için her cycleda güncelenen taglerden var ise 
    Private YazRowNo(0) As Integer           ' indexi. senkron taglerde en kalabalıgına gore atanır
    Private YazSıra As Integer
    Private NotAvaTagName(0) As String
    Private ReadValueBlok(0) As Boolean
    Private Ret_Sayi As String
    Dim NodeOld_ As String

    Private PcPort As String
    Private PcBaudrate As UInt32
    Private PcParity As String
    Private PcStopBit As UInt16
    Private PcDataBit As UInt16
    Private PcFlowCon As String
    Friend PollTime As UInt16
    Friend TimeOutTime As UInt16
    Dim PollSyc_ As UInt16
    ''' <summary>
    ''' Holds ten characters, indices 0 through 9.
    ''' </summary>
    Dim Query(9) As Char
    Dim BytCntOnc_ As Byte
    Friend FailRepeat As Byte
    Dim TimeOutSyc As Boolean
    Dim TimeOutCnt As Integer
    Dim QueryCnt As Integer
    Dim QueryWait As Byte

    Dim SendQuery As String
    Dim RcvStr As String
    Dim bit_word_list(0) As String
    Dim bit_word_val(0) As UShort

    Friend IpAdr As String
    Friend UdpPort As UInt16
    Friend PlcNetAdr As Byte
    Friend PlcNodeAdr As Byte
    Friend PlcUnitAdr As Byte
    Friend PcNetAdr As Byte
    Friend PcNodeAdr As Byte
    Friend fins As Boolean

    ''' <summary>
    ''' Bound -1 makes an empty array with Length 0, not Nothing. Any index fails until the array is
    ''' resized.
    ''' </summary>
    Private RowsErr(-1) As Boolean

    Public CommErr As Boolean

    ''' <summary>
    ''' Both names become empty String arrays with Length 0, like the DateTime array below.
    ''' </summary>
    Public ServerIpArray(-1), ServerIp2Array(-1) As String
    Private RedundantIpSira As Boolean
    Public LastGoodValueTime(-1) As DateTime
    Private TcpRcv2 As TcpRcv
    Friend SendTcpString As String
    Friend TcpNext As Boolean

    ''' <summary>
    ''' Both counters are Long, so they do not overflow at the Integer limit.
    ''' </summary>
    Friend BadCountTcp, GoodCountTcp As Long

    ''' <summary>
    ''' Holds 513 bytes, indices 0 through 512.
    ''' </summary>
    Friend RcvByte(512) As Byte   'burasi önemli eski hostlink kodundan farkı
    Dim HbError As Boolean
    Friend ServerId As Byte

    Dim row As Integer
    Dim col As Integer

    Public ConFault As Boolean
    Public AutoStart_ As Boolean
    Public FileName_ As String
    Public Connection_ As Boolean

    ''' <summary>
    ''' Each event uses an explicit delegate type, so handlers must match that delegate's signature.
    ''' </summary>
    Public Event Connected_ As Connected_EventHandler
    Public Event ReadValue_ As ReadValue_EventHandler
    Public Event ReadErr_ As ReadErr_EventHandler
    Public Event SetErr_ As SetErr_EventHandler
    Public Event TimeOut_ As TimeOut_EventHandler
    Public Event GenericErr_ As GenericErr_EventHandler

    Public MainTagIndex() As Integer
    ''' <summary>
    ''' The field initializer runs when the instance is built, before the constructor body. It
    ''' records when this control was created.
    ''' </summary>
    Dim DerlemeZaman As DateTime = Now()

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
