' Designer-side part of the main form that releases its component container on disposal and
' declares menu controls along with form-level state fields.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports HundredMilesSoftware.UltraID3Lib
Imports Microsoft.WindowsAPICodePack.Shell.PropertySystem
Imports Microsoft.WindowsAPICodePack.Shell
Imports System.Management

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose still runs if disposing the container
        ' throws.
        Try
            ' The container is freed only on an explicit Dispose call (disposing True), and only
            ' if one was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach event handlers to these menu controls.
    ''' </summary>
    Friend WithEvents CoverAndMetadataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlayersCMS As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PlayersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Class-level Dim fields are Private, and these unsized arrays stay Nothing until assigned.
    ''' </summary>
    Dim directfile() As String
    Dim directfileFL() As String
    Dim directfileDropView() As String
    Dim contentshold() As String
    Private PictureFrame1 As ID3PictureFrame
    Private m_PictureFrames As ID3FrameCollection

    'Read COMMAND VARIABLES 
    Dim readName As String
    Dim readsource As String
    Dim readtype As String
    Dim formatread() As String
    Dim formatval As String
    ''' <summary>
    ''' Until set, this field is False and the Integer fields below are 0.
    ''' </summary>
    Dim holdprocess As Boolean
    Private gblheight As Integer
    Private gblwidth As Integer
    Private videoerr As Boolean

End Class
