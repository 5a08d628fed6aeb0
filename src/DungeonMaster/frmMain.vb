' Declares the Windows Forms surface of this form: its toolstrip buttons and menu items, picture
' boxes, labels, a panel, four BetterDragger controls and a CompositeMap, plus the state its
' handlers share. Dispose releases the designer's component container before handing off to the
' base form. The class-level fields below hold the current Rom, screen index, screen, stair
' descriptors and level. Any member of this partial class can read and change them, so they hold
' state between event handlers.
Imports System.IO
Imports System.Text 'For string manipulation
Imports System.Text.RegularExpressions 'Regex
Imports System.Xml.Schema
Imports System.Xml.Serialization

Namespace DungeonMaster
 Partial Public Class frmMain
     Inherits System.Windows.Forms.Form

 #Region " Windows Form Designer generated code "

     'Form overrides dispose to clean up the component list.
     Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
         ' Components in the container are released only on an explicit Dispose, where disposing
         ' is True, and not when the finalizer runs.
         If disposing Then
             ' The container can be Nothing if the designer never created one, so it is checked
             ' before use.
             If Not (components Is Nothing) Then
                 components.Dispose()
             End If
         End If
         ' The base call runs on both paths, so the form's own resources are released whether or
         ' not disposing is True.
         MyBase.Dispose(disposing)
     End Sub

     'Required by the Windows Form Designer
     Private components As System.ComponentModel.IContainer

     ''' <summary>
     ''' With WithEvents, Handles clauses elsewhere in the partial class can attach to these
     ''' controls, and assigning a new instance moves those handlers to it.
     ''' </summary>
     Friend WithEvents CompositeMap As CompositeMap
     Friend WithEvents OptionToggler As ImgToggler
     Friend WithEvents OptionsLabel As System.Windows.Forms.Label
     Friend WithEvents itemsBox As System.Windows.Forms.PictureBox
     Friend WithEvents SplashLogo As System.Windows.Forms.PictureBox
     Friend WithEvents ScreenBorder As System.Windows.Forms.PictureBox
     Friend WithEvents Label5 As System.Windows.Forms.Label
     Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
     Friend WithEvents btnOpen As System.Windows.Forms.ToolStripButton
     Friend WithEvents btnSave As System.Windows.Forms.ToolStripButton
     Friend WithEvents btnSaveAndPlay As System.Windows.Forms.ToolStripButton
     Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
     Friend WithEvents btnClear As System.Windows.Forms.ToolStripButton
     Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
     Friend WithEvents ToolStripDropDownButton2 As System.Windows.Forms.ToolStripDropDownButton
     Friend WithEvents btnQ1L1 As System.Windows.Forms.ToolStripMenuItem
     Friend WithEvents btnQ1L2 As System.Windows.Forms.ToolStripMenuItem
     Friend WithEvents btnQ1L3 As System.Windows.Forms.ToolStripMenuItem
     Friend WithEvents btnQ1L4 As System.Windows.Forms.ToolStripMenuItem
     Friend WithEvents btnQ1L5 As System.Windows.Forms.ToolStripMenuItem
     Friend WithEvents btnQ1L6 As System.Windows.Forms.ToolStripMenuItem
     Friend WithEvents btnQ1L7 As System.Windows.Forms.ToolStripMenuItem
     Friend WithEvents btnQ1L8 As System.Windows.Forms.ToolStripMenuItem
     Friend WithEvents btnQ1L9 As System.Windows.Forms.ToolStripMenuItem
     Friend WithEvents btnQ2L1 As System.Windows.Forms.ToolStripMenuItem
     Friend WithEvents ExtrasPanel As System.Windows.Forms.Panel
     Friend WithEvents btnShowItemPositions As System.Windows.Forms.ToolStripMenuItem
     Friend WithEvents ItemPos4 As System.Windows.Forms.PictureBox
     Friend WithEvents ItemPos3 As System.Windows.Forms.PictureBox
     Friend WithEvents ItemPos2 As System.Windows.Forms.PictureBox
     Friend WithEvents ItemPos1 As System.Windows.Forms.PictureBox
     Friend WithEvents ItemPos1Dragger As DungeonMaster.BetterDragger
     Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
     Friend WithEvents ItemPos2Dragger As DungeonMaster.BetterDragger
     Friend WithEvents ItemPos3Dragger As DungeonMaster.BetterDragger
     Friend WithEvents ItemPos4Dragger As DungeonMaster.BetterDragger
     Friend WithEvents Label4 As System.Windows.Forms.Label
     Friend WithEvents btnPlaceItem As System.Windows.Forms.LinkLabel
     Friend WithEvents picTinyMap As System.Windows.Forms.PictureBox
     Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
     Friend WithEvents btnHelp As System.Windows.Forms.ToolStripButton
 #End Region

     ''' <summary>
     ''' Dim at class level makes these fields Private, so only this class sees them.
     ''' </summary>
     Dim CurrentRom As Rom
     Dim CurrentScreenIndex As Integer
     ''' <summary>
     ''' Scrn and StairDescriptor are types nested inside Rom.
     ''' </summary>
     Dim CurrentScreen As Rom.Scrn
     Dim CurrentScreenStairData As Rom.StairDescriptor
     Dim CurrentStairs As Rom.StairDescriptor

     Dim CurrentLevel As LevelInfo

     Dim gRoomItem As Graphics
     Dim gPassageItemDisplay As Graphics


     Dim ShowingLayout As Integer

     Private _StairForm As StairForm
     ''' <summary>
     ''' Typed as Control rather than a specific control, so it can refer to any control on the
     ''' form.
     ''' </summary>
     Dim ActiveMapItem As Control

     Dim helpForm As HelpForm

 End Class
End Namespace
