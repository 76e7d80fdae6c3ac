' Opens a point-translation dialog modally, then either abandons the operation or redraws the
' graphics when the dialog reports a change, disposing the dialog on both paths.
Imports CubeOffice.CubeADriver
Imports CubeOffice.rib_paste
Imports CubeOffice.FileDescriptor
Imports stdole
Imports System.Data.SqlTypes
Imports PluginBase.Cad
Imports System.Data.SqlClient
Imports System.IO.StringReader
Imports CubeOffice.File_Parametri_Calcoli
Imports CubeOffice.cls_univoco
Imports CubeOffice.frm_ricercaAreeSottoboschi
Imports CubeOffice.MODULE_MAPPEtcw
Imports CubeOffice.raster_georef
Imports CubeOffice.File_Operations
Imports CubeOffice.Constants
Imports CubeOffice.frm_RegistraSaldatura
Imports CubeOffice.nColormix
Imports CubeOffice.Export
Imports CubeOffice.SettingsUp
Imports CubeOffice.CubeAPlugin
Imports CubeOffice.PluginMisure
Imports CubeOffice.MODULE_PUNTIFOTO
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32.Registry
Imports Escavazione.Libretto.Classes
Imports Postprocessing
Imports System.Drawing.Printing
Imports System.Net.Mime.MediaTypeNames
Imports STRUMENTO.Esp_Structures
Imports System.Device.Location
Imports Microsoft.Office.Interop
Imports CubeOffice.frmSalva_coppia_imagini
Imports CubeOffice.ImageStore
Imports Excel = Microsoft.Office.Interop.Excel
Imports CubeOffice.Cls_MyExcellColormix
Imports System.Globalization.CultureInfo
Imports CubeOffice.NMyColor
Imports CubeOffice.CGizmoExp
Imports ICSharpCode.SharpZipLib.Core
Imports CubeOffice.Imports_cntrl_coord
Partial Public Class rito
    Inherits RibbonForm

    Sub TraslaPuntiTopo()

        Dim fr_traslapunti As New frm_traslaPunti
        ' ShowDialog blocks until the dialog closes, so the flags below reflect its final state.
        fr_traslapunti.ShowDialog()
        ' Annulla is read unqualified, not from the dialog; when set, the routine frees the dialog
        ' and leaves without redrawing.
        If Annulla Then
            fr_traslapunti.Close()
            fr_traslapunti.Dispose()
            Exit Sub
        End If

        ' Regenerate only when the dialog flags a modification, sparing an unneeded redraw.
        If fr_traslapunti.Modifica Then
            Me.RigeneraGrafica(False)
        End If
        ' A form shown with ShowDialog is not disposed by closing, so each exit path disposes it
        ' explicitly.
        fr_traslapunti.Close()
        fr_traslapunti.Dispose()

    End Sub


End Class
