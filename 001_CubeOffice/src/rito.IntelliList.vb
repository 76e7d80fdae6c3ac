' Draws a hover hint box over the CAD views and keeps the recent-jobs list in application settings
' up to date. PosizionaFormIntelliList paints text and an optional preview image into the
' off-screen BufferGraphicTemp, then copies BufferBitmapTemp onto the picture box that ThpFinCAD
' selects. ContIntelliList is the state shared with the timer: the tick handler counts it up to 3
' and then calls the 2D or 3D IntelliList routine, while painting sets it to 10, which the timer
' treats as nothing pending. AggiornaLavoriRecenti reorders the fifteen LavRec settings so that
' FileThpAperto ends up in the first slot.
Imports System.IO

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' StriList is measured and drawn as one block, so any line breaks in it give a taller box.
    ''' FileImg is optional: an empty value or a missing file skips the preview and its connecting
    ''' line.
    ''' </summary>
    Private Sub PosizionaFormIntelliList(ByVal StriList As String, Optional ByVal FileImg As String = "")

        Dim PuntoMouse As Point
        Dim MyFont As New Font("Verdana", 9, Drawing.FontStyle.Regular)
        Dim MyBrush As New SolidBrush(Color.FromArgb(255, 200, 200, 255))
        Dim MyBrushOmbra As New SolidBrush(Color.FromArgb(192, 128, 128, 128))
        Dim SF As SizeF
        Dim Pnt As Point
        Dim PntImg As Point
        Dim bmp As Bitmap
        Dim rect As Rectangle
        Dim ptt As Rectangle

        Dim myPen As Pen

        ' If ThpFinCAD matches neither view, PuntoMouse keeps its default of (0,0) and the box is
        ' placed at the top-left of the buffer.
        If ThpFinCAD = CAD_PIANTA Then
            PuntoMouse = PicCADPianta.PointToClient(Cursor.Position)
        ElseIf ThpFinCAD = CAD_3D Then
            PuntoMouse = PicCAD3D.PointToClient(Cursor.Position)
        End If

        myPen = New Pen(Brushes.DarkBlue)
        myPen.Width = 1

        ' SF sets the box size exactly to the text extent. The text is later drawn 3 px right and
        ' 1 px down inside it, so long text can touch the right border.
        SF = BufferGraphicTemp.MeasureString(StriList, MyFont)

        ' The box normally sits 10 px right of and below the cursor. Each axis flips on its own
        ' when the box would pass FinX or FinY. For example, with FinX = 800, cursor X = 700 and a
        ' width of 150, 860 > 800, so the box is drawn with its left edge at 700 - 150 - 10 = 540.
        If (PuntoMouse.X + 10) + SF.Width > FinX Then
            If (PuntoMouse.Y + 10) + SF.Height > FinY Then

                ' The shadow is the same rectangle offset by 5 px in both directions, painted
                ' first so the box covers all of it except a bottom-right edge.
                BufferGraphicTemp.FillRectangle(MyBrushOmbra, PuntoMouse.X - SF.Width - 10 + 5, PuntoMouse.Y - SF.Height - 10 + 5, SF.Width, SF.Height)
                BufferGraphicTemp.FillRectangle(MyBrush, PuntoMouse.X - SF.Width - 10, PuntoMouse.Y - SF.Height - 10, SF.Width, SF.Height)
                ' MyBrush is recoloured in place to a lighter tint and used for a fixed 37 px band
                ' at the top of the box. The band height does not follow the font, so a one-line
                ' box shorter than 37 px gets a band that spills past its bottom.
                MyBrush.Color = Color.FromArgb(255, 230, 230, 255)
                BufferGraphicTemp.FillRectangle(MyBrush, PuntoMouse.X - SF.Width - 10, PuntoMouse.Y - SF.Height - 10, SF.Width, 37)

                BufferGraphicTemp.DrawRectangle(myPen, PuntoMouse.X - SF.Width - 10, PuntoMouse.Y - SF.Height - 10, SF.Width, SF.Height)
                BufferGraphicTemp.DrawRectangle(myPen, PuntoMouse.X - SF.Width - 10, PuntoMouse.Y - SF.Height - 10, SF.Width, 37)
                BufferGraphicTemp.DrawString(StriList, MyFont, Brushes.Black, PuntoMouse.X - SF.Width - 7, PuntoMouse.Y - SF.Height - 9)

                ' Pnt keeps the box's top-left corner. It is the start point of the line drawn to
                ' the preview image below.
                Pnt.X = PuntoMouse.X - SF.Width - 10
                Pnt.Y = PuntoMouse.Y - SF.Height - 10
            Else

                BufferGraphicTemp.FillRectangle(MyBrushOmbra, PuntoMouse.X - SF.Width - 10 + 5, PuntoMouse.Y + 10 + 5, SF.Width, SF.Height)
                BufferGraphicTemp.FillRectangle(MyBrush, PuntoMouse.X - SF.Width - 10, PuntoMouse.Y + 10, SF.Width, SF.Height)
                MyBrush.Color = Color.FromArgb(255, 230, 230, 255)
                BufferGraphicTemp.FillRectangle(MyBrush, PuntoMouse.X - SF.Width - 10, PuntoMouse.Y + 10, SF.Width, 37)

                BufferGraphicTemp.DrawRectangle(myPen, PuntoMouse.X - SF.Width - 10, PuntoMouse.Y + 10, SF.Width, SF.Height)
                BufferGraphicTemp.DrawRectangle(myPen, PuntoMouse.X - SF.Width - 10, PuntoMouse.Y + 10, SF.Width, 37)
                BufferGraphicTemp.DrawString(StriList, MyFont, Brushes.Black, PuntoMouse.X - SF.Width - 7, PuntoMouse.Y + 11)

                Pnt.X = PuntoMouse.X - SF.Width - 10
                Pnt.Y = PuntoMouse.Y + 10
            End If
        Else
            ' Same placement as above, but the box stays to the right of the cursor and only the
            ' vertical direction is chosen here.
            If (PuntoMouse.Y + 10) + SF.Height > FinY Then

                BufferGraphicTemp.FillRectangle(MyBrushOmbra, PuntoMouse.X + 10 + 5, PuntoMouse.Y - SF.Height - 10 + 5, SF.Width, SF.Height)
                BufferGraphicTemp.FillRectangle(MyBrush, PuntoMouse.X + 10, PuntoMouse.Y - SF.Height - 10, SF.Width, SF.Height)
                MyBrush.Color = Color.FromArgb(255, 230, 230, 255)
                BufferGraphicTemp.FillRectangle(MyBrush, PuntoMouse.X + 10, PuntoMouse.Y - SF.Height - 10, SF.Width, 37)

                BufferGraphicTemp.DrawRectangle(myPen, PuntoMouse.X + 10, PuntoMouse.Y - SF.Height - 10, SF.Width, SF.Height)
                BufferGraphicTemp.DrawRectangle(myPen, PuntoMouse.X + 10, PuntoMouse.Y - SF.Height - 10, SF.Width, 37)
                BufferGraphicTemp.DrawString(StriList, MyFont, Brushes.Black, PuntoMouse.X + 13, PuntoMouse.Y - SF.Height - 9)

                Pnt.X = PuntoMouse.X + 10
                Pnt.Y = PuntoMouse.Y - SF.Height - 10
            Else

                BufferGraphicTemp.FillRectangle(MyBrushOmbra, PuntoMouse.X + 10 + 5, PuntoMouse.Y + 10 + 5, SF.Width, SF.Height)
                BufferGraphicTemp.FillRectangle(MyBrush, PuntoMouse.X + 10, PuntoMouse.Y + 10, SF.Width, SF.Height)
                MyBrush.Color = Color.FromArgb(255, 230, 230, 255)
                BufferGraphicTemp.FillRectangle(MyBrush, PuntoMouse.X + 10, PuntoMouse.Y + 10, SF.Width, 37)

                BufferGraphicTemp.DrawRectangle(myPen, PuntoMouse.X + 10, PuntoMouse.Y + 10, SF.Width, SF.Height)
                BufferGraphicTemp.DrawRectangle(myPen, PuntoMouse.X + 10, PuntoMouse.Y + 10, SF.Width, 37)
                BufferGraphicTemp.DrawString(StriList, MyFont, Brushes.Black, PuntoMouse.X + 13, PuntoMouse.Y + 11)

                Pnt.X = PuntoMouse.X + 10
                Pnt.Y = PuntoMouse.Y + 10
            End If

        End If

        ' File.Exists is checked before loading so that a missing image silently skips the preview
        ' instead of raising the error dialog.
        If FileImg <> "" Then
            If File.Exists(FileImg) Then

                Try
                    bmp = New Bitmap(FileImg)

                    'determina il rettangolo nella bitmap da estrarre 
                    rect.X = 0
                    rect.Y = 0
                    rect.Width = bmp.Width
                    rect.Height = bmp.Height

                    ' The preview goes at the left edge, at the top when the cursor is in the
                    ' upper half of the view and at the bottom otherwise, so it tends to sit on
                    ' the half where the cursor is.
                    If PuntoMouse.Y <= FinY / 2 Then
                        ptt.X = 0
                        ptt.Y = 0
                        ptt.Height = 200
                        ' Height is fixed at 200 and width keeps the aspect ratio. For a 640x480
                        ' bitmap, 200*640/480 = 266.67, which is rounded to 267 when stored in the
                        ' Integer field. A zero-height bitmap would divide by zero here.
                        ptt.Width = (200 * bmp.Width) / bmp.Height
                        'disegna la bitmap 
                        BufferGraphicTemp.DrawImage(bmp, ptt, rect, GraphicsUnit.Pixel)

                        ' PntImg is the image's right edge: its bottom-right corner for the top
                        ' placement and its top-right corner for the bottom placement, so the line
                        ' ends at the corner nearest the middle of the view.
                        PntImg.X = (200 * bmp.Width) / bmp.Height
                        PntImg.Y = 200

                    Else
                        ptt.X = 0
                        ptt.Y = FinY - 200
                        ptt.Height = 200
                        ptt.Width = (200 * bmp.Width) / bmp.Height
                        'disegna la bitmap 
                        BufferGraphicTemp.DrawImage(bmp, ptt, rect, GraphicsUnit.Pixel)

                        PntImg.X = (200 * bmp.Width) / bmp.Height
                        PntImg.Y = FinY - 200
                    End If

                Catch ex As System.Exception
                    ' Every GDI object is released here because Exit Sub skips the disposal
                    ' further down. ContIntelliList is still set to 10 so the timer does not keep
                    ' retrying the failing image.
                    If bmp IsNot Nothing Then bmp.Dispose()
                    MyBrush.Dispose()
                    MyFont.Dispose()
                    myPen.Dispose()
                    MyBrushOmbra.Dispose()
                    ContIntelliList = 10
                    MessageBox.Show(GetMsg(1991) & vbCrLf & ex.Message, GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End Try


                ' The connector runs from the hint box corner to the image corner, both drawn with
                ' the same 1 px dark blue pen.
                BufferGraphicTemp.DrawLine(myPen, Pnt, PntImg)

                bmp.Dispose()
            End If
        End If

        ' Brushes, font and pen are created on every call, so they must be disposed on every path
        ' out of the method.
        MyBrush.Dispose()
        MyFont.Dispose()
        myPen.Dispose()
        MyBrushOmbra.Dispose()

        ' The finished buffer is copied straight onto the control through CreateGraphics, without
        ' a Paint event. The next repaint of the control will therefore overwrite the hint.
        If ThpFinCAD = CAD_PIANTA Then
            If BufferBitmapTemp IsNot Nothing Then
                Using g As Graphics = PicCADPianta.CreateGraphics
                    g.DrawImage(BufferBitmapTemp, 0, 0)
                End Using
            End If

        ElseIf ThpFinCAD = CAD_3D Then
            If BufferBitmapTemp IsNot Nothing Then
                Using g As Graphics = PicCAD3D.CreateGraphics
                    g.DrawImage(BufferBitmapTemp, 0, 0)
                End Using
            End If

        End If

        ' A value of 10 marks the hint as shown. The tick handler ignores it until other code
        ' changes ContIntelliList.
        ContIntelliList = 10
    End Sub

    ''' <summary>
    ''' Acts as a hover delay. Any value other than 10 is counted up one step per tick, and once it
    ''' reaches 3 the IntelliList routine for the active view runs. From 0, the call happens on the
    ''' third tick.
    ''' </summary>
    Private Sub TimerIntelliList_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerIntelliList.Tick

        If ContIntelliList <> 10 Then
            ContIntelliList += 1
            ' The value is clamped at 3 rather than reset, so while the conditions below fail the
            ' check repeats on every tick until one passes or the value becomes 10.
            If ContIntelliList >= 3 Then
                ContIntelliList = 3
                If ThpFinCAD = CAD_PIANTA Then
                    If PicCADPianta.Focused = True Then
                        Call IntelliListCAD2D()
                        Exit Sub
                    End If
                ElseIf ThpFinCAD = CAD_3D Then
                    If PicCAD3D.Focused = True Then
                        ' In the 3D view the hint runs only while the selection tool is active and
                        ' the view has focus. In the plan view, focus alone is enough.
                        If btnSelezione3D.Checked = True Then
                            Call IntelliListCAD3D()
                            Exit Sub
                        End If
                    End If
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' The list is kept in fifteen separate settings, LavRec1 to LavRec15, with LavRec1 as the most
    ''' recent.
    ''' </summary>
    Private Sub AggiornaLavoriRecenti()

        ' If the open file is already in slot k, it is swapped with slot 1: the old first entry
        ' moves to slot k and the other slots keep their order. For example, with A,B,C,D and D
        ' reopened, the list becomes D,B,C,A. These branches return before the Save call below.
        If FileThpAperto = My.Settings.LavRec2 Then
            My.Settings.LavRec2 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
            Exit Sub
        ElseIf FileThpAperto = My.Settings.LavRec3 Then
            My.Settings.LavRec3 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
            Exit Sub
        ElseIf FileThpAperto = My.Settings.LavRec4 Then
            My.Settings.LavRec4 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
            Exit Sub
        ElseIf FileThpAperto = My.Settings.LavRec5 Then
            My.Settings.LavRec5 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
            Exit Sub
        ElseIf FileThpAperto = My.Settings.LavRec6 Then
            My.Settings.LavRec6 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
            Exit Sub
        ElseIf FileThpAperto = My.Settings.LavRec7 Then
            My.Settings.LavRec7 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
            Exit Sub
        ElseIf FileThpAperto = My.Settings.LavRec8 Then
            My.Settings.LavRec8 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
            Exit Sub
        ElseIf FileThpAperto = My.Settings.LavRec9 Then
            My.Settings.LavRec9 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
            Exit Sub
        ElseIf FileThpAperto = My.Settings.LavRec10 Then
            My.Settings.LavRec10 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
            Exit Sub
        ElseIf FileThpAperto = My.Settings.LavRec11 Then
            My.Settings.LavRec11 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
            Exit Sub
        ElseIf FileThpAperto = My.Settings.LavRec12 Then
            My.Settings.LavRec12 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
            Exit Sub
        ElseIf FileThpAperto = My.Settings.LavRec13 Then
            My.Settings.LavRec13 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
            Exit Sub
        ElseIf FileThpAperto = My.Settings.LavRec14 Then
            My.Settings.LavRec14 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
            Exit Sub
        ElseIf FileThpAperto = My.Settings.LavRec15 Then
            My.Settings.LavRec15 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
            Exit Sub
        ElseIf FileThpAperto <> My.Settings.LavRec1 Then
            My.Settings.LavRec15 = My.Settings.LavRec14
            My.Settings.LavRec14 = My.Settings.LavRec13
            My.Settings.LavRec13 = My.Settings.LavRec12
            My.Settings.LavRec12 = My.Settings.LavRec11
            My.Settings.LavRec11 = My.Settings.LavRec10
            My.Settings.LavRec10 = My.Settings.LavRec9
            My.Settings.LavRec9 = My.Settings.LavRec8
            My.Settings.LavRec8 = My.Settings.LavRec7
            My.Settings.LavRec7 = My.Settings.LavRec6
            My.Settings.LavRec6 = My.Settings.LavRec5
            My.Settings.LavRec5 = My.Settings.LavRec4
            My.Settings.LavRec4 = My.Settings.LavRec3
            My.Settings.LavRec3 = My.Settings.LavRec2
            My.Settings.LavRec2 = My.Settings.LavRec1
            My.Settings.LavRec1 = FileThpAperto
        End If

        ' This is reached only after the shift branch or when the file is already first, which
        ' persists the settings.
        My.Settings.Save()

    End Sub

End Class
