' Part of the main form that holds its current callback action along with TDxInput keyboard and
' device objects.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports StickFont.modMain

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Kept per form instance, so each form tracks its own callback action.
    ''' </summary>
    Private CallBackAction As CallbackActionType

    Private Keyboard As TDxInput.Keyboard
    Private Device As TDxInput.Device

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

End Class
