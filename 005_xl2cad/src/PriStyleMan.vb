' Holds the Windows Forms side of a dialog: it declares the form's layout panels, two radio
' buttons and a status strip as event-capable fields, builds them in the constructor, and releases
' owned components on disposal.
Imports BricscadApp

Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.GraphicsSystem

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PriStyleMan
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these fields WithEvents lets handler methods attach with Handles clauses, and
    ''' assigning a new control to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents InsLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ShtLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents MidLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BakLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ColLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SizLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ProLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents RgtLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LinLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DrawLine As System.Windows.Forms.RadioButton
    Friend WithEvents DrawPoly As System.Windows.Forms.RadioButton
    Friend WithEvents StaStr As System.Windows.Forms.StatusStrip
    Friend WithEvents StrLbl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StaLab As System.Windows.Forms.ToolStripStatusLabel

    Dim IsInit As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base form's disposal run even if releasing the component container
        ' throws.
        Try
            ' Components are released only on an explicit Dispose, not on finalization, and only
            ' when the container exists, since it stays Nothing if no component was ever added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
