' A page-designer element for a rectangular container panel. It holds background colours, a
' gradient style, an optional background image, and docking and "extensible" (full-width)
' settings. It saves these as JSON, draws a design-time preview, and writes the HTML, CSS and
' script for export. Init must run first, because it stores the kernel wrapper and kernel that
' every other member reads. Load, Save, CopyFrom and ApplyPropertyBagToObject fill the public
' fields that Draw and the export methods later read. During export the host calls ExportCSSObject
' (which may write resized copies of the background image), ExportHTMLLayoutObjectPre and Next
' around the children, and ExportToDHTML; many branches change when the kernel reports the jQuery
' Mobile version.
Imports KernelManageObject
Imports LMHypKernelWrp10
Imports System.Drawing.Drawing2D
Imports KernFileIO

''' <summary>
''' m_privateobjectwrp is an inherited field assigned in Init; m_objectwrp exposes it as a
''' CLMObject. The kernel-side layout values (w, h, margins, padding, floating) are read from that
''' wrapper, not stored here.
''' </summary>
Public Class OBJPanel
    Inherits CLMManageObject
    ''' <summary>
    ''' Set only by Init through GetKernel; any member called before Init that touches the kernel
    ''' fails on Nothing.
    ''' </summary>
    Private m_kernel As CLMKernel
    ''' <summary>
    ''' Created in Init around the wrapper and this panel; GetPropertyClass hands this same instance
    ''' to the host.
    ''' </summary>
    Public m_netcomclass As PanelPropertyClass
    ''' <summary>
    ''' Raised at the end of OnParentChanged, after the extensible flags have been updated, so
    ''' handlers see the new values.
    ''' </summary>
    Public Event OnParentChange()

    ''' <summary>
    ''' The two allowed values of m_BodyBGBitmapKeepRatio; Load falls back to BgBitmapStretch
    ''' whenever the image settings cannot be read.
    ''' </summary>
    Public Const BgBitmapStretch As Integer = 0
    Public Const BgBitmapKeepRatio As Integer = 1

    ''' <summary>
    ''' GenerateSmallerImages tries sizes of BASESIZE_WIDTH * i for i = 1 to NumberOfResize, i.e.
    ''' 240, 480 … 1680 pixels on the image's shorter side.
    ''' </summary>
    Const NumberOfResize = 7
    Const BASESIZE_WIDTH = 240
    ''' <summary>
    ''' Inserted between the export name without extension and the size index, e.g. "bg" +
    ''' "_LMResized_" + 2 + ".jpg" gives "bg_LMResized_2.jpg"; GenerateImage writes that name and
    ''' GenerateOptionalMediaQueryString builds the same name for the CSS url().
    ''' </summary>
    Const SIZE_STRING = "_LMResized_"

    ''' <summary>
    ''' m_dockingPosition stores these members as integers, so their order matters. Save writes the
    ''' member name and Load parses it back, so renaming a member breaks older saved pages.
    ''' ExportCSSObject and ReflectDockingPosition each have one case per member.
    ''' </summary>
    Public Enum DockingPosition
        POS_CENTER_CENTER
        POS_CENTER_LEFT
        POS_TOP_CENTER
        POS_CENTER_RIGHT
        POS_BOTTOM_CENTER
        POS_TOP_LEFT
        POS_TOP_RIGHT
        POS_BOTTOM_LEFT
        POS_BOTTOM_RIGTH
    End Enum

    ''' <summary>
    ''' Colour specifications in the kernel's palette string form; FindColorInPalette turns them
    ''' into an alpha fraction 0..1 plus RGB. With a solid style, a colour that resolves to zero
    ''' alpha makes Draw show the dashed placeholder outline instead of a fill.
    ''' </summary>
    Public m_BackgroundColor1 As String = "ARGB:00FFFFFF"
    Public m_BackgroundColor2 As String = "ARGB:00FFFFFF"
    ''' <summary>
    ''' 0 = solid, 1 = left to right, 2 = top to bottom, 3 = top-left to bottom-right, 4 =
    ''' bottom-left to top-right. GetBrush also draws 5 as a radial fill; GetBackgroundColor writes
    ''' CSS gradients for 1 to 4.
    ''' </summary>
    Public m_GradientStyle As Integer = 0
    ''' <summary>
    ''' When True, ExportCSSObject gives the panel fixed positioning at m_dockingPosition, and
    ''' ExportToDHTML moves it under body.
    ''' </summary>
    Public m_dockingEnabled As Boolean = False
    Public m_dockingPosition As Integer = 0
    ''' <summary>
    ''' Full-width mode. OnParentChanged forces it to False when the parent is not the page, and
    ''' SetIsFullWidth is driven from it in Load and CopyFrom.
    ''' </summary>
    Public m_extensibleChecked As Boolean = False
    ''' <summary>
    ''' Whether the extensible option may be turned on. It is set by OnParentChanged and copied by
    ''' CopyFrom, but Save does not write it.
    ''' </summary>
    Public m_extensibleEnabled As Boolean = True

    ''' <summary>
    ''' Absolute path while in memory and a project-relative path in the saved JSON; empty means no
    ''' image. Load clears it when CheckFile fails, and Draw clears it when the image cannot be
    ''' rendered.
    ''' </summary>
    Public m_BodyBGFilename As String = ""
    Public m_BodyBGBitmapKeepRatio As Integer = BgBitmapStretch

    Private m_ResMan As New Resources.ResourceManager("LMPanel.strings", Me.GetType().Assembly)

    ''' <summary>
    ''' m_privateobjectwrp must be assigned before the first m_objectwrp access on the next line.
    ''' The desktop defaults give a non-floating block of fixed height with a 480 minimum that can
    ''' host and dock children. The mobile branch then overrides part of this with a floating,
    ''' auto-height, full-width element with centred children and 3 px vertical margins.
    ''' </summary>
    Public Overrides Sub Init(ByVal objet As Object)
        m_privateobjectwrp = objet
        m_objectwrp.GetKernel(m_kernel)
        m_netcomclass = New PanelPropertyClass(m_objectwrp, Me)
        m_objectwrp.floating = LMFloatingAttributes.LM_FLOATING_NO
        m_objectwrp.display = LMDisplayAttributes.LM_DISPLAY_BLOCK
        m_objectwrp.autoheight = False
        m_objectwrp.min_height = 480
        m_objectwrp.IsCanBeParent = True
        m_objectwrp.IsDockInParentAllowed = True
        m_objectwrp.HasAutoHeight = True
        Me.SupportsApparition = True

        If m_kernel.isjQueryMobileVersion() Then
            m_objectwrp.floating = LMFloatingAttributes.LM_FLOATING_YES
            m_objectwrp.min_height = 100
            m_objectwrp.autoheight = True
            m_objectwrp.IsChildsAlign = LMChildsAlignAttributes.LM_CHILDS_CENTER
            m_objectwrp.margin_top = 3
            m_objectwrp.margin_bottom = 3
            m_objectwrp.margin_left = 0
            m_objectwrp.margin_right = 0
            m_objectwrp.IsFullWidth = True
            m_objectwrp.NeedContentAlignmentToolbar = True
            m_objectwrp.NeedPaddingToolbar = True
        End If
    End Sub

    Public Overrides ReadOnly Property ObjectName() As String
        Get
            ' Returns an empty string before Init has stored the wrapper, so Load's CheckFile
            ' message and other callers never see Nothing.
            If Me.m_objectwrp Is Nothing Then
                Return ""
            End If
            Return Me.m_objectwrp.objectname
        End Get
    End Property

    Public ReadOnly Property m_objectwrp As CLMObject
        Get
            ' DirectCast throws InvalidCastException if the stored wrapper is some other type;
            ' Nothing passes through as Nothing.
            Return DirectCast(Me.m_privateobjectwrp, CLMObject)
        End Get
    End Property

    Public Overrides Function Load(fio As KernFileIO.KernFileIO) As Boolean
        Try

            If m_kernel.GetCurPageVersion() >= m_kernel.VersionStringToDouble("10.0.0.0") Then
                Dim str As String
                Dim jsonDataContent As LitJson.JsonData
                fio.LoadStringW(str)
                jsonDataContent = LitJson.JsonMapper.ToObject(str)
                m_BackgroundColor1 = jsonDataContent("m_BackgroundColor1")
                m_BackgroundColor2 = jsonDataContent("m_BackgroundColor2")
                ' "NULL" marks an unset gradient. A value that CInt cannot parse is ignored, so
                ' m_GradientStyle keeps its current value.
                If CStr(jsonDataContent("m_GradientStyle")) <> "NULL" Then
                    Try
                        m_GradientStyle = CInt(jsonDataContent("m_GradientStyle").ToString)
                    Catch ex As Exception
                    End Try
                End If
                ' On a mobile page the docking, extensible and image keys are skipped even if
                ' present, so those fields keep their defaults.
                If Not m_kernel.isjQueryMobileVersion() Then
                    m_dockingEnabled = jsonDataContent("m_dockingEnabled")
                    ' Enum.Parse expects the member name written by Save, e.g. "POS_TOP_LEFT"
                    ' gives 5. These two lines have no local Try, so a missing or unknown value
                    ' makes the whole Load return False.
                    m_dockingPosition = [Enum].Parse(GetType(DockingPosition), jsonDataContent("m_dockingPosition"))
                    Try
                        m_extensibleChecked = jsonDataContent("m_extensibleChecked")
                        If m_extensibleChecked Then
                            ' Full width is only switched on here, never off; a panel that loads
                            ' with False keeps whatever full-width state the wrapper already had.
                            Me.SetIsFullWidth(m_kernel, m_extensibleChecked)
                        End If
                    Catch ex As Exception
                        m_extensibleChecked = False
                    End Try
                    Try
                        ' Save writes both image keys only when an image is set. For panels
                        ' without an image this lookup therefore fails, and the Catch resets the
                        ' filename and ratio to their defaults; that is the normal path.
                        m_BodyBGBitmapKeepRatio = jsonDataContent("m_BodyBGBitmapKeepRatio")
                        m_BodyBGFilename = m_kernel.FileToAbsolutePath(jsonDataContent("m_BodyBGFilename"))
                        ' The "NULL" test runs on the result of FileToAbsolutePath, not on the raw
                        ' JSON value.
                        If m_BodyBGFilename = "NULL" Then m_BodyBGFilename = ""

                        ' A CheckFile result of 0 makes the panel behave as if no image were set;
                        ' the file name and a message naming this method are passed to the kernel
                        ' with the page and object name.
                        If m_kernel.CheckFile(m_BodyBGFilename, -1, 0, m_kernel.GetCurrentPageFilename(), Me.ObjectName, "OBJPanel:Load - m_BodyBGFilename not found") = 0 Then
                            m_BodyBGFilename = ""
                        End If
                    Catch ex As Exception
                        m_BodyBGFilename = ""
                        m_BodyBGBitmapKeepRatio = BgBitmapStretch
                    End Try
                End If


            ElseIf m_kernel.isjQueryMobileVersion() Then
                ' Older mobile layout: three strings in fixed order, colour 1, colour 2, then the
                ' gradient style as text, with "NULL" meaning unset.
                Dim str As String
                fio.LoadStringW(m_BackgroundColor1)
                fio.LoadStringW(m_BackgroundColor2)
                fio.LoadStringW(str)
                If str <> "NULL" Then
                    Try
                        m_GradientStyle = CInt(str)
                    Catch ex As Exception
                    End Try
                End If
            Else
                ' Oldest desktop layout holds only the first colour; every other field keeps its
                ' initial value.
                fio.LoadStringW(m_BackgroundColor1)
            End If

            ' Reached for every format, even if CheckFile cleared the image; only an escaped
            ' exception gives False.
            Return (True)
        Catch ex As Exception
            Return (False)
        End Try
    End Function

    Public Overrides Function SetPageMarkerTag() As String
        Return ("Panel {")
    End Function

    ''' <summary>
    ''' Always writes the version-10 JSON layout, whatever version the page was loaded from. The
    ''' gradient style is stored as text, which Load reads back through ToString and CInt. The
    ''' result is always True, because nothing here catches errors.
    ''' </summary>
    Public Overrides Function Save(fio As KernFileIO.KernFileIO) As Boolean
        Dim jsonContent As New LitJson.JsonData()
        jsonContent("m_BackgroundColor1") = m_BackgroundColor1
        jsonContent("m_BackgroundColor2") = m_BackgroundColor2
        jsonContent("m_GradientStyle") = CStr(m_GradientStyle)
        ' Same desktop-only key set that Load reads; mobile pages save only colours and gradient.
        If Not m_kernel.isjQueryMobileVersion() Then
            jsonContent("m_dockingEnabled") = m_dockingEnabled
            ' The member name is written, which Load parses back.
            jsonContent("m_dockingPosition") = CType(m_dockingPosition, DockingPosition).ToString()
            jsonContent("m_extensibleChecked") = m_extensibleChecked
            If m_BodyBGFilename <> "" Then
                ' Stored relative to the project; Load turns it back into an absolute path with
                ' FileToAbsolutePath.
                jsonContent("m_BodyBGFilename") = m_kernel.FileToRelatifPath(m_BodyBGFilename)
                jsonContent("m_BodyBGBitmapKeepRatio") = m_BodyBGBitmapKeepRatio
            End If
        End If
        Dim strjsonContent As String = LitJson.JsonMapper.ToJson(jsonContent)
        fio.WriteString(strjsonContent)
        Return True
    End Function

    ''' <summary>
    ''' When an image is set, asks the kernel to import it into the project's IMAGES files before
    ''' saving. With no image this does nothing.
    ''' </summary>
    Public Overrides Sub PreSave()
        If m_BodyBGFilename <> "" Then
            Me.m_kernel.ImportFileToProject(m_BodyBGFilename, "IMAGES")
        End If
    End Sub

    ''' <summary>
    ''' Returns the image path relative to the web output, or Nothing when no image is set or its
    ''' extension is not in validExtensions. As a side effect, an image outside the web path may be
    ''' copied to its export location.
    ''' </summary>
    Public Function GetImageFilenameForHTML() As String
        Dim exportFilename As String = ""
        Dim fi As IO.FileInfo
        Dim ext As String
        Dim exportResult As Integer
        If m_BodyBGFilename <> "" Then
            fi = New System.IO.FileInfo(m_BodyBGFilename)
            ' Lowercased so that, for example, "BG.JPG" is checked as ".jpg".
            ext = fi.Extension.ToLower
            If validExtensions.Contains(ext) Then
                ' A file already under the kernel's web path is referenced where it is, without
                ' export or copy.
                If m_BodyBGFilename.IndexOf(m_kernel.WebPath) >= 0 Then
                    exportFilename = m_BodyBGFilename
                Else
                    ' GetExportName fills exportFilename with the target path. For results 0 and 1
                    ' no copy is made here; for any other result the target folder is created and
                    ' the file is copied through FCopyCheckDate.
                    exportResult = m_kernel.GetExportName(m_BodyBGFilename, exportFilename)
                    If exportResult <> 0 And exportResult <> 1 Then
                        fi = New System.IO.FileInfo(exportFilename)
                        IO.Directory.CreateDirectory(fi.DirectoryName)
                        m_kernel.FCopyCheckDate(m_BodyBGFilename, exportFilename)
                    End If
                End If
                Return Me.m_kernel.FileToRelatifPathWeb(exportFilename)
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Preview: a colour or gradient fill (or the dashed outline when transparent), then the
    ''' optional image drawn cover-style over it. Alpha comes back as a fraction and is scaled to a
    ''' byte, e.g. 0.5 * 255 = 127.5, which CInt rounds to 128.
    ''' </summary>
    Public Overrides Sub Draw(graf As Graphics, xi As Integer, yi As Integer, wi As Integer, hi As Integer)
        Dim tr As Double
        Dim R As Integer
        Dim G As Integer
        Dim B As Integer
        Dim S1 As Integer
        Dim A1, A2 As Integer

        m_kernel.FindColorInPalette(Me.m_BackgroundColor1, tr, R, G, B, S1, -1)
        A1 = CInt(tr * 255)
        Dim Col1 As System.Drawing.Color = System.Drawing.Color.FromArgb(A1, R, G, B)
        m_kernel.FindColorInPalette(Me.m_BackgroundColor2, tr, R, G, B, S1, -1)
        A2 = CInt(tr * 255)
        Dim Col2 As System.Drawing.Color = System.Drawing.Color.FromArgb(A2, R, G, B)
        ' For a solid style only colour 1 counts; for a gradient both must be fully transparent
        ' before the placeholder is drawn instead of a fill.
        If (m_GradientStyle = 0 And A1 = 0) Or (m_GradientStyle <> 0 And A1 = 0 And A2 = 0) Then
            ' Four dashed rectangles, each inset one pixel and two pixels narrower than the last:
            ' two black, then two white. For wi = 100 their widths are 99, 97, 95 and 93.
            Dim pen1 As New Pen(Color.Black, 1)
            pen1.DashStyle = Drawing2D.DashStyle.Dash
            graf.DrawRectangle(pen1, xi, yi, wi - 1, hi - 1)
            pen1.Dispose()

            pen1 = New Pen(Color.Black, 1)
            pen1.DashStyle = Drawing2D.DashStyle.Dash
            graf.DrawRectangle(pen1, xi + 1, yi + 1, wi - 3, hi - 3)
            pen1.Dispose()

            pen1 = New Pen(Color.White, 1)
            pen1.DashStyle = Drawing2D.DashStyle.Dash
            graf.DrawRectangle(pen1, xi + 2, yi + 2, wi - 5, hi - 5)
            pen1.Dispose()

            pen1 = New Pen(Color.White, 1)
            pen1.DashStyle = Drawing2D.DashStyle.Dash
            graf.DrawRectangle(pen1, xi + 3, yi + 3, wi - 7, hi - 7)
            pen1.Dispose()
        Else
            ' The brush geometry and the filled area both use wi + 1 by hi + 1, so the gradient
            ' ends exactly at the filled edge.
            Dim Br As Brush = GetBrush(m_GradientStyle, Col1, Col2, xi, yi, wi + 1, hi + 1)
            graf.FillRectangle(Br, xi, yi, wi + 1, hi + 1)
            Br.Dispose()
        End If

        ' The image is scaled so that it covers the panel on both axes, then centre-cropped, like
        ' the "background-size: cover" that the exported CSS uses.
        If Not (m_BodyBGFilename = "") Then
            Try
                Dim img As Bitmap = New Bitmap(m_BodyBGFilename)
                Dim imgWidth As Double = img.Width
                Dim imgHeight As Double = img.Height
                Dim divWidth As Double = m_objectwrp.w
                Dim divHeight As Double = m_objectwrp.h
                Dim imageRatio As Double = imgHeight / imgWidth
                Dim panelRatio As Double = divHeight / divWidth
                Dim tempNewHeight As Double
                Dim tempNewWidth As Double

                ' A panel taller in proportion than the image fixes the height and derives the
                ' width. For example, a 400x200 image (ratio 0.5) in a 300x300 panel (ratio 1)
                ' scales to 600x300, and the crop starts 0.5 * |600 - 300| = 150 pixels from the
                ' left.
                If (panelRatio > imageRatio) Then
                    tempNewHeight = divHeight
                    tempNewWidth = divHeight / imageRatio
                Else
                    tempNewWidth = divWidth
                    tempNewHeight = divWidth * imageRatio
                End If

                Dim tempBmp As Bitmap = New Bitmap(img, CInt(tempNewWidth), CInt(tempNewHeight))
                img.Dispose()

                Dim sourceRect As Rectangle
                Try
                    sourceRect = New Rectangle(CInt(0.5 * Math.Abs(tempNewWidth - divWidth)), CInt(0.5 * Math.Abs(tempNewHeight - divHeight)), CInt(divWidth + 0.5 * Math.Abs(tempNewWidth - divWidth)), CInt(divHeight + 0.5 * Math.Abs(tempNewHeight - divHeight)))
                    Dim right As Int32 = sourceRect.Left + sourceRect.Width
                    Dim maxright As Int32 = tempBmp.Width - sourceRect.Left
                    If (right > maxright) Then
                        sourceRect.Width = maxright
                    End If

                    Dim bottom As Int32 = sourceRect.Top + sourceRect.Height
                    Dim maxbottom As Int32 = tempBmp.Height - sourceRect.Top
                    If (bottom > maxbottom) Then
                        sourceRect.Height = maxbottom
                    End If
                Catch ex As Exception

                End Try

                ' The cropped part is copied into a new bitmap of the source rectangle's size and
                ' drawn at xi, yi without further scaling.
                Dim dividedImage = New Bitmap(sourceRect.Width, sourceRect.Height)
                Using gr As Graphics = Graphics.FromImage(dividedImage)
                    gr.DrawImage(tempBmp, New Rectangle(0, 0, sourceRect.Width, sourceRect.Height), sourceRect, GraphicsUnit.Pixel)
                    tempBmp.Dispose()
                End Using
                graf.DrawImage(dividedImage, xi, yi)
                dividedImage.Dispose()
            Catch ex As Exception
                ' On any image failure the user gets a message box, and the file name is cleared.
                ' The message therefore does not repeat on every repaint, but the image is also
                ' gone from the model, and a later Save omits it.
                MsgBox(ex.Message & " due to " & m_BodyBGFilename)
                m_BodyBGFilename = ""
            End Try


        End If


    End Sub

    Public Overrides Sub DrawThumbnail(graf As Graphics, wi As Integer, hi As Integer)
        ' Same rendering as the editor view, placed at the origin of the thumbnail surface.
        Draw(graf, 0, 0, wi, hi)
    End Sub

    ''' <summary>
    ''' Builds CSS declarations for the fill. Each colour appears as rgba() with alpha formatted to
    ''' three decimals in the invariant culture, and as #AARRGGBB for the legacy filter. For red
    ''' 255, green 0, blue 0 and alpha 0.5 this gives "rgba(255, 0, 0, 0.500)" and "#80FF0000",
    ''' because 127.5 rounds to 128 = 0x80.
    ''' </summary>
    Public Function GetBackgroundColor() As String
        Dim red1, green1, blue1, index1 As Integer
        Dim c1, c2 As String
        Dim tColor1, tColor2 As Color
        Dim rgbColor1, rgbColor2 As String
        Dim red2, green2, blue2, index2 As Integer
        Dim alpha1 As Double, alpha2 As Double
        Dim gradient As String
        Dim gradientType As Integer
        Dim backgroundColorCSS As String

        ' The alpha factor is 0 to 1.
        m_kernel.FindColorInPalette(Me.m_BackgroundColor1, alpha1, red1, green1, blue1, index1, -1)
        m_kernel.FindColorInPalette(Me.m_BackgroundColor2, alpha2, red2, green2, blue2, index2, -1)
        rgbColor1 = "rgba(" & red1 & ", " & green1 & ", " & blue1 & ", " & alpha1.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
        rgbColor2 = "rgba(" & red2 & ", " & green2 & ", " & blue2 & ", " & alpha2.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
        tColor1 = Color.FromArgb(Convert.ToInt32(alpha1 * 255), red1, green1, blue1)
        tColor2 = Color.FromArgb(Convert.ToInt32(alpha2 * 255), red2, green2, blue2)

        c1 = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", tColor1.A, tColor1.R, tColor1.G, tColor1.B)
        c2 = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", tColor2.A, tColor2.R, tColor2.G, tColor2.B)

        ' The filter's gradientType stays 1 (horizontal) for every style except the vertical style
        ' 2, which sets 0.
        gradientType = 1
        gradient = ""
        Select Case m_GradientStyle
            ' With no gradient the second colour is made equal to the first, so the filter
            ' appended below paints a solid colour.
            Case 0 'No gradient
                gradient = ""
                rgbColor2 = rgbColor1
                c2 = c1
            Case 1
                ' Each gradient style is written as several vendor-prefixed forms followed by the
                ' standard linear-gradient with the same direction.
                gradient = "background-image: -ms-linear-gradient(left, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: -moz-linear-gradient(left, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: -o-linear-gradient(left, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: -webkit-gradient(linear, left top, right top, color-stop(0, " & rgbColor1 & "), color-stop(1, " & rgbColor2 & "));" &
                           "background-image: -webkit-linear-gradient(left, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: linear-gradient(to right, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);"
            Case 2
                gradientType = 0
                gradient = "background-image: -ms-linear-gradient(top, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: -moz-linear-gradient(top, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: -o-linear-gradient(top, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: -webkit-gradient(linear, left top, left bottom, color-stop(0, " & rgbColor1 & "), color-stop(1, " & rgbColor2 & "));" &
                           "background-image: -webkit-linear-gradient(top, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: linear-gradient(to bottom, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);"
            Case 3
                gradient = "background-image: -ms-linear-gradient(top left, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: -moz-linear-gradient(top left, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: -o-linear-gradient(top left, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: -webkit-gradient(linear, left top, right bottom, color-stop(0, " & rgbColor1 & "), color-stop(1, " & rgbColor2 & "));" &
                           "background-image: -webkit-linear-gradient(top left, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: linear-gradient(to bottom right, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);"
            Case 4
                gradient = "background-image: -ms-linear-gradient(bottom left, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: -moz-linear-gradient(bottom left, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: -o-linear-gradient(bottom left, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: -webkit-gradient(linear, left bottom, right top, color-stop(0, " & rgbColor1 & "), color-stop(1, " & rgbColor2 & "));" &
                           "background-image: -webkit-linear-gradient(bottom left, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);" &
                           "background-image: linear-gradient(to top right, " & rgbColor1 & " 0%, " & rgbColor2 & " 100%);"
        End Select
        ' Appended for every style, so a style with no Case here (including 5) still gets the
        ' filter rule, but no background-image.
        gradient = gradient & "filter:progid:DXImageTransform.Microsoft.gradient(startColorstr=" & c1 & ",endColorstr=" & c2 & ", gradientType=" & gradientType & ");"
        backgroundColorCSS = ""
        ' A background-color is written only for the solid style; gradients rely on the
        ' background-image rules above.
        If m_GradientStyle = 0 Then backgroundColorCSS = "background-color: " & rgbColor1 & "; "
        ' The result is CSS declarations. Callers splice it into a rule before its closing brace.
        Return backgroundColorCSS & " " & gradient
    End Function

    'Return the ratio between height and width of original image
    Function GenerateSmallerImages(ByRef filename As String, ByRef maxValue As Integer, ByRef minValue As Integer) As Double
        ' Works on the exported copy of the background image (found through GetExportName from
        ' m_BodyBGFilename), not on the filename argument. It returns the image's width divided by
        ' its height. maxValue and minValue come back as the size indexes of the variants to
        ' write, with 0 meaning none.
        Dim baseImageName, imageExt As String
        Dim baseImageBitmap As Bitmap
        Dim ratio As Double = 1
        Dim basesize, finalsize As Integer
        Dim i As Integer

        baseImageName = ""
        m_kernel.GetExportName(m_BodyBGFilename, baseImageName)
        imageExt = baseImageName.Substring(baseImageName.LastIndexOf("."), baseImageName.Length - baseImageName.LastIndexOf("."))
        ' GIF images are never resized: both indexes are set to 0 and the ratio 1 is returned.
        If imageExt.ToLower = ".gif" Then
            maxValue = 0
            minValue = 0
            Return (1)
        End If

        ' A panel with no area returns 1 without touching maxValue or minValue; ExportCSSObject
        ' sets both to 0 beforehand.
        If (m_objectwrp.w <= 0) Or (m_objectwrp.h <= 0) Then
            Return ratio
        End If

        Dim orientationIsLandscape As Boolean
        Try

            baseImageBitmap = New Bitmap(baseImageName)

            If (baseImageBitmap.Height <= 0) Or (baseImageBitmap.Width <= 0) Then
                Return ratio
            End If

            maxValue = 0
            minValue = 0
            orientationIsLandscape = False

            ' The shorter image side decides the size. A portrait or square image (ratio <= 1)
            ' compares panel width with image width, and a landscape one compares heights.
            ratio = baseImageBitmap.Width / baseImageBitmap.Height

            basesize = 0
            finalsize = 0
            If ratio <= 1 Then
                orientationIsLandscape = False
                basesize = m_objectwrp.w
                finalsize = baseImageBitmap.Width
            Else
                orientationIsLandscape = True
                basesize = m_objectwrp.h
                finalsize = baseImageBitmap.Height
            End If

            ' For example, a 480x480 panel and a 2000x1000 image pass all three tests: 720 < 2000,
            ' 720 < 1000 and basesize 480 <= 1680. So resizing goes on.
            If (m_objectwrp.w + BASESIZE_WIDTH >= baseImageBitmap.Width) Or (m_objectwrp.h + BASESIZE_WIDTH >= baseImageBitmap.Height) Or (basesize > BASESIZE_WIDTH * NumberOfResize) Then
                'Objects is bigger or too near the original image size
                'and browsers only efficientlly support up to 2560 pixel wide image
                baseImageBitmap.Dispose()
                Return (ratio)
            End If

            ' Full-width panels skip the search, so maxValue stays 0 and the CSS uses the
            ' unresized export image.
            If m_extensibleChecked = False Then
                For i = 1 To NumberOfResize
                    ' Picks the first step whose size reaches the panel's side, is still smaller
                    ' than the image, and keeps the other side at least as large as the panel. For
                    ' the 480x480 panel and 2000x1000 image (ratio 2), i = 1 fails (480 > 240),
                    ' and i = 2 passes: 480 <= 480, 1000 > 480, and 480 * 2 = 960 >= 480. So both
                    ' indexes become 2.
                    If (basesize <= BASESIZE_WIDTH * i) And (finalsize > BASESIZE_WIDTH * i) Then
                        'Smallest image size needed
                        'We want at least the original width of the object without upscalling,
                        'Else rescale until max resize if not enough
                        If (orientationIsLandscape = True) And (BASESIZE_WIDTH * i * ratio >= m_objectwrp.w) Then
                            'In landscape mode the width wall be defined according to the Y ratio
                            'So we have to check if the original height of the object will not be 
                            'bigger than the original image
                            minValue = i
                            maxValue = i
                            Exit For
                        ElseIf (orientationIsLandscape = False) And (BASESIZE_WIDTH * i / ratio >= m_objectwrp.h) Then
                            'In portrait mode the height wall be defined according to the X ratio
                            'So we have to check if the original width of the object will not be 
                            'bigger than the original image
                            minValue = i
                            maxValue = i
                            Exit For
                        End If
                    End If
                Next
            End If
            If Not maxValue = 0 Then
                Dim fNameWOE As String = baseImageName.Substring(0, baseImageName.LastIndexOf("."))
                ' The search always sets minValue equal to maxValue, so this loop writes one file.
                ' In the example it writes "<name>_LMResized_2" at 960x480.
                For i = maxValue To minValue Step -1
                    GenerateImage(ratio, BASESIZE_WIDTH * i, fNameWOE & SIZE_STRING & i, imageExt, baseImageBitmap)
                Next
            End If
            baseImageBitmap.Dispose()

        Catch ex As Exception
        End Try
        Return ratio
    End Function


    ''' <summary>
    ''' newSmallestSize applies to the shorter side and ratio (width / height) gives the other.
    ''' Ratio 2 at 480 gives 960x480, and ratio 0.5 at 480 gives 480x960. The whole source is drawn
    ''' bicubically into the new bitmap. Any exception is swallowed, so in that case no file is
    ''' written.
    ''' </summary>
    Public Sub GenerateImage(ratio As Double, newSmallestSize As Integer, ByRef imageName As String, ByRef imageExt As String, ByRef baseImage As Bitmap)
        Dim smallBmp As Bitmap
        Dim gr As Graphics
        Dim newHeight As Integer = 0
        Dim newWidth As Integer = 0
        Dim imgFormat As System.Drawing.Imaging.ImageFormat

        Try

            If ratio > 1 Then
                newHeight = newSmallestSize
                newWidth = CInt(newSmallestSize * ratio)
            Else
                newWidth = newSmallestSize
                newHeight = CInt(newSmallestSize / ratio)
            End If

            smallBmp = New Bitmap(newWidth, newHeight)
            gr = Graphics.FromImage(smallBmp)
            gr.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            gr.DrawImage(baseImage, New Rectangle(0, 0, newWidth, newHeight), New Rectangle(0, 0, baseImage.Width, baseImage.Height), GraphicsUnit.Pixel)
            gr.Dispose()

            ' JPEG input stays JPEG and everything else is saved as PNG, whatever the extension's
            ' case. imageExt is ByRef, so the caller's extension changes to ".png" for other kinds.
            imgFormat = System.Drawing.Imaging.ImageFormat.Png
            Select Case imageExt.ToLower
                Case ".jpg"
                    imgFormat = System.Drawing.Imaging.ImageFormat.Jpeg
                Case ".jpeg"
                    imgFormat = System.Drawing.Imaging.ImageFormat.Jpeg
                ' GIF and PNG keep the PNG format chosen above and keep their extension.
                Case ".gif"

                Case ".png"

                Case Else
                    imageExt = ".png"
                    imgFormat = System.Drawing.Imaging.ImageFormat.Png
            End Select

            ' The variant is saved next to the export image under imageName + extension;
            ' Bitmap.Save replaces a file of the same name.
            smallBmp.Save(imageName & imageExt, imgFormat)
            smallBmp.Dispose()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Receives the panel's own CSS rule text, rewrites it, passes the result to the base
    ''' ExportCSSObject, and writes extra rules (placeholder, extensible, Alpha, NoAlpha) straight
    ''' to fio. Values are changed by text replacement, so they must appear exactly as matched here,
    ''' e.g. "width:480" with no space.
    ''' </summary>
    Public Overrides Function ExportCSSObject(fio As KernFileIO.KernFileIO, strCSSObj As String, strCSSFrame As String, userid As String, zindex As Integer, visible As Boolean, _
            x As Integer, y As Integer, w As Integer, h As Integer) As Boolean
        Dim backgroundCSS As String
        Dim lw, lh As Integer
        Dim imageResizeRatio As Double
        Dim pLeft, pRight, pTop, pBottom As Integer
        Dim pwidth, pheight As Integer
        lw = m_objectwrp.w
        lh = m_objectwrp.h
        pLeft = 0
        pTop = 0
        pRight = 0
        pBottom = 0
        ' get padding
        GetPadding(pLeft, pTop, pRight, pBottom)

        pwidth = pLeft + pRight
        pheight = pTop + pBottom
        If pwidth > 0 Then
            ' Keeps the padded box at its design size: width 480 with left and right padding 10
            ' each becomes "width:460". String.Replace changes every occurrence of the text,
            ' including one inside a longer name such as "min-width:480".
            strCSSObj = strCSSObj.Replace("width:" & lw, "width:" & (lw - pwidth))
        End If
        ' Height is reduced only for fixed-height panels; an auto-height panel's height text is
        ' left as it is.
        If pheight > 0 And m_objectwrp.autoheight = False Then
            strCSSObj = strCSSObj.Replace("height:" & lh, "height:" & (lh - pheight))
        End If
        backgroundCSS = GetBackgroundColor()
        If m_kernel.isjQueryMobileVersion() And m_objectwrp.IsChildsAlign = LMChildsAlignAttributes.LM_CHILDS_CENTER Then
            ' Inserted before every closing brace in the rule text, normally the single one that
            ' ends the rule.
            strCSSObj = strCSSObj.Replace("}", "text-align: center;}")
        End If
        ' String.Count here is the number of characters. When frame CSS is supplied, nothing below
        ' runs: nothing is written and the base is not called, yet True is returned.
        If (strCSSFrame.Count <= 0) Then
            strCSSObj = strCSSObj.Replace("}", GetPaddingCSSString() & "}")
            Dim heightLessPadding As Double
            Dim minHeight As Double
            Dim frameCSS As String = ""
            Dim newHeight As String = ""
            Dim newWidth As String = ""
            ' On mobile, ExportToDHTML wraps the panel in an <a> with id userid_container. Its
            ' float, size, min-size and margins are moved to a "#userid_container" rule in
            ' frameCSS, and float and margins go to updateStrCSSObj with Nothing values, as the
            ' docking code does for properties a position leaves unset.
            If m_kernel.isjQueryMobileVersion() Then
                Dim dictToUpdate As Dictionary(Of String, String)

                Dim fltVal As String = getCSSValFromStrCSSObj(strCSSObj, "float")

                Dim minHeightVal As String = getCSSValFromStrCSSObj(strCSSObj, "min-height")
                Dim minWidthVal As String = getCSSValFromStrCSSObj(strCSSObj, "min-width")

                newHeight = lh & "px"
                newWidth = lw & "px"
                Dim widthCSSVal As String = getCSSValFromStrCSSObj(strCSSObj, "width")

                ' Full width turns pixels into percentages of the panel plus its margins. For lw
                ' 300 and 10 px margins the container is 320. Each margin is CInt(1000 / 320) = 3,
                ' so the width is 94%. With 16 px padding on each side, each padding share is
                ' CInt(1600 / 320) = 5, so the inner width is 90%.
                If Me.m_objectwrp.IsFullWidth Then
                    Dim marginLeftVal, marginTopVal, marginRightVal, marginBottomVal As Integer
                    Dim marginLeftPart, marginRightPart, paddingLeftPart, paddingRightPart As Integer
                    Dim containerWidth As Integer

                    marginLeftVal = 0
                    marginTopVal = 0
                    marginRightVal = 0
                    marginBottomVal = 0
                    Me.GetMargin(marginLeftVal, marginTopVal, marginRightVal, marginBottomVal)

                    containerWidth = lw + marginLeftVal + marginRightVal

                    marginLeftPart = CInt((marginLeftVal * 100) / containerWidth)
                    marginRightPart = CInt((marginRightVal * 100) / containerWidth)
                    paddingLeftPart = CInt((pLeft * 100) / containerWidth)
                    paddingRightPart = CInt((pRight * 100) / containerWidth)

                    Dim widthPart As Integer = 100 - marginLeftPart - marginRightPart
                    newWidth = widthPart & "%"
                    widthCSSVal = 100 - paddingLeftPart - paddingRightPart & "%"
                End If
                Dim marginCSSVal As String = getCSSValFromStrCSSObj(strCSSObj, "margin")
                Dim marginLeftCSSVal As String = getCSSValFromStrCSSObj(strCSSObj, "margin-left")
                Dim marginRightCSSVal As String = getCSSValFromStrCSSObj(strCSSObj, "margin-right")
                Dim marginTopCSSVal As String = getCSSValFromStrCSSObj(strCSSObj, "margin-top")
                Dim marginBottomCSSVal As String = getCSSValFromStrCSSObj(strCSSObj, "margin-bottom")

                Dim paddingCSSVal As String = getCSSValFromStrCSSObj(strCSSObj, "padding")
                Dim paddingLeftCSSVal As String = getCSSValFromStrCSSObj(strCSSObj, "padding-left")
                Dim paddingRightCSSVal As String = getCSSValFromStrCSSObj(strCSSObj, "padding-right")
                Dim paddingTopCSSVal As String = getCSSValFromStrCSSObj(strCSSObj, "padding-top")
                Dim paddingBottomCSSVal As String = getCSSValFromStrCSSObj(strCSSObj, "padding-bottom")
                frameCSS = "#" & userid & "_container{display: inline-block;"
                If Not (fltVal = Nothing) Then
                    frameCSS = frameCSS & " float: " & fltVal & ";"
                End If
                If Me.m_objectwrp.autoheight Then
                    frameCSS = frameCSS & " height: auto;"
                Else
                    ' The container height is the panel height minus the padding-top and
                    ' padding-bottom values parsed from the rule, e.g. 100px - 3px - 3px = 94px,
                    ' with negative results clamped to 0.
                    heightLessPadding = Double.Parse(newHeight.Replace("px", "")) - Double.Parse(paddingTopCSSVal.Replace("px", "")) - Double.Parse(paddingBottomCSSVal.Replace("px", ""))
                    If heightLessPadding < 0 Then heightLessPadding = 0
                    If Not (newHeight = Nothing) Then
                        frameCSS = frameCSS & " height: " & heightLessPadding.ToString & "px;"
                    End If
                End If
                If Not (newWidth = Nothing) Then
                    frameCSS = frameCSS & " width: " & newWidth & ";"
                End If
                If Not (minHeightVal = Nothing) Then
                    minHeight = Double.Parse(minHeightVal.Replace("px", "")) - Double.Parse(paddingTopCSSVal.Replace("px", "")) - Double.Parse(paddingBottomCSSVal.Replace("px", ""))
                Else
                    minHeight = 0
                End If
                If minHeight < 0 Then minHeight = 0
                If Not (minHeightVal = Nothing) Then
                    frameCSS = frameCSS & " min-height: " & minHeight.ToString & "px;"
                End If

                dictToUpdate = New Dictionary(Of String, String)
                ' The panel's min-height is always passed again as the padding-reduced value, or
                ' "0px" when the rule had none.
                dictToUpdate.Add("min-height", minHeight.ToString & "px")
                strCSSObj = updateStrCSSObj(strCSSObj, dictToUpdate, Nothing)

                If Not (minWidthVal = Nothing) Then
                    frameCSS = frameCSS & " min-width: " & minWidthVal & ";"
                End If

                If Not (marginCSSVal = Nothing) Then
                    frameCSS = frameCSS & " margin: " & marginCSSVal & ";"
                End If
                If Not (marginLeftCSSVal = Nothing) Then
                    frameCSS = frameCSS & " margin-left: " & marginLeftCSSVal & ";"
                End If

                If Not (marginRightCSSVal = Nothing) Then
                    frameCSS = frameCSS & " margin-right: " & marginRightCSSVal & ";"
                End If
                If Not (marginTopCSSVal = Nothing) Then
                    frameCSS = frameCSS & " margin-top: " & marginTopCSSVal & ";"
                End If
                If Not (marginBottomCSSVal = Nothing) Then
                    frameCSS = frameCSS & " margin-bottom: " & marginBottomCSSVal & ";"
                End If
                frameCSS = frameCSS & "overflow: hidden;"

                dictToUpdate = New Dictionary(Of String, String)
                dictToUpdate.Add("float", Nothing)
                dictToUpdate.Add("margin", Nothing)
                dictToUpdate.Add("margin-left", Nothing)
                dictToUpdate.Add("margin-right", Nothing)
                dictToUpdate.Add("margin-top", Nothing)
                dictToUpdate.Add("margin-bottom", Nothing)
                If Not (widthCSSVal = Nothing) Then
                    dictToUpdate.Add("width", widthCSSVal)
                End If
                strCSSObj = updateStrCSSObj(strCSSObj, dictToUpdate, Nothing)

                ' A docked mobile panel's container also takes the padding and becomes static at
                ' 100% width, with the fixed height lh unless the panel is auto-height.
                If Me.m_objectwrp.DockInParent Then
                    If Not (paddingCSSVal = Nothing) Then
                        frameCSS = frameCSS & " padding: " & paddingCSSVal & ";"
                    End If
                    If Not (paddingLeftCSSVal = Nothing) Then
                        frameCSS = frameCSS & " padding-left: " & paddingLeftCSSVal & ";"
                    End If
                    If Not (paddingRightCSSVal = Nothing) Then
                        frameCSS = frameCSS & " padding-right: " & paddingRightCSSVal & ";"
                    End If
                    If Not (paddingTopCSSVal = Nothing) Then
                        frameCSS = frameCSS & " padding-top: " & paddingTopCSSVal & ";"
                    End If
                    If Not (paddingBottomCSSVal = Nothing) Then
                        frameCSS = frameCSS & " padding-bottom: " & paddingBottomCSSVal & ";"
                    End If

                    frameCSS = frameCSS & " position: static; width: 100%;"
                    If Not m_objectwrp.autoheight Then frameCSS = frameCSS & " height: " & lh & "px;"

                End If
                frameCSS = frameCSS & "}"
            End If

            ' For an extensible, non-docked panel that floats, a placeholder rule is written
            ' first. It copies the panel's declarations under the "_placeholder" selector, is
            ' displayed only when the panel is initially visible with no delay, and gets auto
            ' height, relative position and no vertical padding.
            If Me.m_extensibleChecked = True Then
                If Not m_dockingEnabled And m_objectwrp.floating > 0 Then
                    Dim placeHolderCSSObj As String = "#" & userid & "_placeholder" & strCSSObj.Substring(strCSSObj.IndexOf("{"))

                    Dim dictToUpdate As New Dictionary(Of String, String)
                    dictToUpdate.Add("display", If(Me.m_objectwrp.IsInitialyVisible = True And Me.m_objectwrp.DelayApp = 0, "block", "none"))
                    dictToUpdate.Add("height", "auto")
                    dictToUpdate.Add("position", "relative")
                    dictToUpdate.Add("padding-top", "0px")
                    dictToUpdate.Add("padding-bottom", "0px")
                    placeHolderCSSObj = updateStrCSSObj(placeHolderCSSObj, dictToUpdate, "#" & userid & "_placeholder")

                    fio.WriteString(placeHolderCSSObj)
                End If

                Dim extensibleDiv As New Dictionary(Of String, String)

                ' A non-docked extensible panel spans the page (left and right 0) at its page Y
                ' minus the top margin, with the margin added back. For y 200 and margin-top 10
                ' this gives top 190px and margin-top 10px. Its own padding is zeroed because the
                ' inner _extensible div carries it.
                If Not m_dockingEnabled Then
                    extensibleDiv.Add("position", "absolute")
                    extensibleDiv.Add("right", "0")
                    extensibleDiv.Add("left", "0")
                    extensibleDiv.Add("top", (Me.m_objectwrp.YRelativeToPage - Me.m_objectwrp.margin_top) & "px")
                    extensibleDiv.Add("height", "auto")
                    extensibleDiv.Add("z-index", zindex.ToString)
                    extensibleDiv.Add("padding-top", "0px")
                    extensibleDiv.Add("padding-bottom", "0px")
                    extensibleDiv.Add("padding-left", "0px")
                    extensibleDiv.Add("padding-right", "0px")
                    extensibleDiv.Add("margin-top", m_objectwrp.margin_top & "px")
                    extensibleDiv.Add("margin-bottom", m_objectwrp.margin_bottom & "px")
                End If
                ' The panel never gets narrower than its design width, even though it stretches to
                ' 100%.
                extensibleDiv.Add("min-width", (Me.m_objectwrp.w & "px"))
                extensibleDiv.Add("width", "100%")
                strCSSObj = updateStrCSSObj(strCSSObj, extensibleDiv, Nothing)
                ' The inner div keeps the design width centred by auto margins, and its height
                ' subtracts the vertical padding it also carries. Height 480 with 20 px top and
                ' bottom padding gives 440px.
                fio.WriteString("#" & userid & "_extensible {position:relative;left:0px;height:" & (Me.m_objectwrp.h - Me.m_objectwrp.padding_top - Me.m_objectwrp.padding_bottom) & "px;top:0px;width:" & Me.m_objectwrp.w & "px;padding-top:" & Me.m_objectwrp.padding_top & "px;padding-bottom:" & Me.m_objectwrp.padding_bottom & "px;padding-right:" & Me.m_objectwrp.padding_right & "px;padding-left:" & Me.m_objectwrp.padding_left & "px;margin:auto; overflow:hidden}")
                If Not m_dockingEnabled And m_objectwrp.floating > 0 Then
                    ' Reserves the panel's full design height in the flow where the floating panel
                    ' would stand.
                    fio.WriteString("#" & userid & "_placeholder_extensible {position:relative;left:0px;height:" & Me.m_objectwrp.h & "px;top:0px;width:" & Me.m_objectwrp.w & "px; margin:auto}")
                End If
            End If
            ' Docking positions the panel fixed against the viewport. Each position sets the
            ' offsets it pins to 0 and passes the opposite ones as Nothing. A centred axis has
            ' both offsets at 0 with auto margins, e.g. POS_TOP_CENTER uses left and right 0 with
            ' auto left and right margins.
            If Me.m_dockingEnabled Then
                Dim dockingDiv As New Dictionary(Of String, String)
                dockingDiv.Add("position", "fixed")
                dockingDiv.Add("-webkit-transform", "translate3d(0px, 0px, 0px)")
                dockingDiv.Add("z-index", "9999")
                Select Case Me.m_dockingPosition
                    Case DockingPosition.POS_CENTER_CENTER
                        dockingDiv.Add("left", "0")
                        dockingDiv.Add("right", "0")
                        dockingDiv.Add("top", "0")
                        dockingDiv.Add("bottom", "0")
                        dockingDiv.Add("margin-top", "auto")
                        dockingDiv.Add("margin-bottom", "auto")
                        dockingDiv.Add("margin-left", "auto")
                        dockingDiv.Add("margin-right", "auto")
                    Case DockingPosition.POS_CENTER_LEFT
                        dockingDiv.Add("left", "0")
                        dockingDiv.Add("right", Nothing)
                        dockingDiv.Add("top", "0")
                        dockingDiv.Add("bottom", "0")
                        dockingDiv.Add("margin-top", "auto")
                        dockingDiv.Add("margin-bottom", "auto")
                        dockingDiv.Add("margin-left", "0")
                        dockingDiv.Add("margin-right", "0")
                    Case DockingPosition.POS_TOP_CENTER
                        dockingDiv.Add("left", "0")
                        dockingDiv.Add("right", "0")
                        dockingDiv.Add("top", "0")
                        dockingDiv.Add("bottom", Nothing)
                        dockingDiv.Add("margin-top", "0")
                        dockingDiv.Add("margin-bottom", "0")
                        dockingDiv.Add("margin-left", "auto")
                        dockingDiv.Add("margin-right", "auto")
                    Case DockingPosition.POS_CENTER_RIGHT
                        dockingDiv.Add("left", Nothing)
                        dockingDiv.Add("right", "0")
                        dockingDiv.Add("top", "0")
                        dockingDiv.Add("bottom", "0")
                        dockingDiv.Add("margin-top", "auto")
                        dockingDiv.Add("margin-bottom", "auto")
                        dockingDiv.Add("margin-left", "0")
                        dockingDiv.Add("margin-right", "0")
                    Case DockingPosition.POS_BOTTOM_CENTER
                        dockingDiv.Add("left", "0")
                        dockingDiv.Add("right", "0")
                        dockingDiv.Add("top", Nothing)
                        dockingDiv.Add("bottom", "0")
                        dockingDiv.Add("margin-top", "0")
                        dockingDiv.Add("margin-bottom", "0")
                        dockingDiv.Add("margin-left", "auto")
                        dockingDiv.Add("margin-right", "auto")
                    Case DockingPosition.POS_TOP_LEFT
                        dockingDiv.Add("left", "0")
                        dockingDiv.Add("right", Nothing)
                        dockingDiv.Add("top", "0")
                        dockingDiv.Add("bottom", Nothing)
                        dockingDiv.Add("margin-top", "0")
                        dockingDiv.Add("margin-bottom", "0")
                        dockingDiv.Add("margin-left", "0")
                        dockingDiv.Add("margin-right", "0")
                    Case DockingPosition.POS_TOP_RIGHT
                        dockingDiv.Add("right", "0")
                        dockingDiv.Add("left", Nothing)
                        dockingDiv.Add("top", "0")
                        dockingDiv.Add("bottom", Nothing)
                        dockingDiv.Add("margin-top", "0")
                        dockingDiv.Add("margin-bottom", "0")
                        dockingDiv.Add("margin-left", "0")
                        dockingDiv.Add("margin-right", "0")
                    Case DockingPosition.POS_BOTTOM_LEFT
                        dockingDiv.Add("left", "0")
                        dockingDiv.Add("right", Nothing)
                        dockingDiv.Add("top", Nothing)
                        dockingDiv.Add("bottom", "0")
                        dockingDiv.Add("margin-top", "0")
                        dockingDiv.Add("margin-bottom", "0")
                        dockingDiv.Add("margin-left", "0")
                        dockingDiv.Add("margin-right", "0")
                    Case DockingPosition.POS_BOTTOM_RIGTH
                        dockingDiv.Add("right", "0")
                        dockingDiv.Add("left", Nothing)
                        dockingDiv.Add("top", Nothing)
                        dockingDiv.Add("bottom", "0")
                        dockingDiv.Add("margin-top", "0")
                        dockingDiv.Add("margin-bottom", "0")
                        dockingDiv.Add("margin-left", "0")
                        dockingDiv.Add("margin-right", "0")
                End Select
                strCSSObj = updateStrCSSObj(strCSSObj, dockingDiv, Nothing)
            End If

            ' Calling this exports or copies the image when needed, before resized variants are
            ' generated from the export copy.
            Dim baseImageFileName As String = GetImageFilenameForHTML()
            Dim maxValue, minValue As Integer
            maxValue = 0
            minValue = 0
            imageResizeRatio = 1
            If Not (baseImageFileName = "") And Not (baseImageFileName Is Nothing) Then
                imageResizeRatio = GenerateSmallerImages(baseImageFileName, maxValue, minValue)
                ' Converted to forward slashes for use inside a CSS url().
                baseImageFileName = baseImageFileName.Replace("\", "/")
            End If
            ' Without children the background goes on the panel's own rule. With children it goes
            ' on a separate "Alpha" layer at 100% size, and a relatively positioned "NoAlpha"
            ' sibling follows; ExportHTMLLayoutObjectPre writes both of those divs.
            If m_objectwrp.ChildCount = 0 Then
                Dim mediaQueriesString As String = ""
                If m_BodyBGFilename = "" Then
                    mediaQueriesString = ""
                    ' The colour or gradient declarations are spliced before the closing brace of
                    ' the panel rule; the mobile container rule is appended after it.
                    strCSSObj = strCSSObj.Replace("}", backgroundCSS & "}")
                    strCSSObj = strCSSObj & frameCSS
                Else
                    strCSSObj = strCSSObj & frameCSS
                    mediaQueriesString = GenerateOptionalMediaQueryString(userid, maxValue, minValue, imageResizeRatio, baseImageFileName, backgroundCSS)
                End If
                strCSSObj = strCSSObj & mediaQueriesString
                MyBase.ExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)
            Else
                ' Export Background
                strCSSObj = strCSSObj & frameCSS
                MyBase.ExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)
                ' The Alpha layer carries the colour alone when there is no image, or when
                ' GetImageFilenameForHTML refused the extension and returned Nothing.
                If m_BodyBGFilename = "" Or baseImageFileName Is Nothing Then
                    fio.WriteString("#" & userid & "Alpha {position:absolute;left:0px;top:0px;width:100%;height:100%;" & backgroundCSS & "}")
                Else
                    fio.WriteString("#" & userid & "Alpha" & "{position:absolute;left:0px;top:0px;width:100%;height:100%;}")
                    Dim mediaQueriesString As String = GenerateOptionalMediaQueryString(userid & "Alpha", maxValue, minValue, imageResizeRatio, baseImageFileName, backgroundCSS)
                    fio.WriteString(mediaQueriesString)
                End If
                fio.WriteString("#" & userid & "NoAlpha {position:relative;}")
            End If
        End If

        Return True
    End Function

    Private Function GenerateOptionalMediaQueryString(ByRef target As String, maxValue As Integer, minValue As Integer, ratio As Double, ByRef baseImageFileName As String, ByRef colorstr As String) As String
        Dim imageExt As String
        Dim mediaQueriesString As String = ""
        If baseImageFileName Is Nothing Or baseImageFileName = "" Then
            Return "#" & target & "{ " & colorstr & "}"
        End If

        imageExt = baseImageFileName.Substring(baseImageFileName.LastIndexOf("."), baseImageFileName.Length - baseImageFileName.LastIndexOf("."))
        Dim baseImageNameWOExt As String = baseImageFileName.Substring(0, baseImageFileName.LastIndexOf("."))

        Dim targetImageName As String = ""
        ' Full-width panels, or a search that found no size, use the export image itself.
        ' Otherwise the size suffix is inserted before the extension, e.g. "img/bg.jpg" with
        ' maxValue 2 becomes "img/bg_LMResized_2.jpg".
        If m_objectwrp.IsFullWidth Then
            targetImageName = ""
        Else
            If maxValue = 0 Then
                targetImageName = ""
            Else
                targetImageName = SIZE_STRING & maxValue
            End If
        End If

        mediaQueriesString = mediaQueriesString & "#" & target & "{ " & colorstr & "; background-image: url(""" & baseImageNameWOExt & targetImageName & imageExt & """); background-position: center center; background-size: cover}"
        Return mediaQueriesString
    End Function

    ''' <summary>
    ''' Opens the panel's divs before its children are written; ExportHTMLLayoutObjectNext must
    ''' close them under the same conditions. The ids written here match the selectors produced by
    ''' ExportCSSObject.
    ''' </summary>
    Public Overrides Function ExportHTMLLayoutObjectPre(fio As KernFileIO.KernFileIO, strFrameStart As String, strFrameEnd As String, _
            alt As String, userid As String, ByRef tab As Integer) As Boolean

        Dim myCSSclass As String = "object-is-container"
        Dim tabstr As String = ""
        If m_kernel.isjQueryMobileVersion Then
            myCSSclass = myCSSclass & " action-on-element-container"
        End If
        ' The placeholder pair is written complete here (both divs opened and closed), so Next
        ' does not close it; it exists only for desktop extensible panels that float and are not
        ' docked.
        If Me.m_extensibleChecked And Not m_dockingEnabled And m_objectwrp.floating > 0 And Not m_kernel.isjQueryMobileVersion Then
            fio.WriteString(tabstr & "<div class='" & myCSSclass & "' id='" & userid & "_placeholder'>")
            fio.WriteString(tabstr & "<div class='" & myCSSclass & "' id='" & userid & "_placeholder_extensible'></div>" & "</div>")
        End If

        'Extensible Div
        fio.WriteString(tabstr & "<div class='" & myCSSclass & "' id='" & userid & "'>")
        tabstr = tabstr & "    "
        ' The Alpha and NoAlpha divs are written as empty siblings ahead of the children; the
        ' Alpha layer holds the background painted by the CSS.
        If m_objectwrp.ChildCount <> 0 Then
            fio.WriteString(tabstr & "<div id='" & userid & "Alpha'></div>")
            fio.WriteString(tabstr & "<div id='" & userid & "NoAlpha'></div>")
        End If

        ' The _extensible div is left open so that the children end up inside it; Next closes it
        ' under the same condition.
        If Me.m_extensibleChecked And Not m_kernel.isjQueryMobileVersion Then
            fio.WriteString(tabstr & "<div class='" & myCSSclass & "' id='" & userid & "_extensible'>")
            tabstr = tabstr & "    "
        End If
        Return True
    End Function

    Public Overrides Function ExportHTMLLayoutObjectNext(fio As KernFileIO.KernFileIO, strFrameEnd As String, ByRef tab As Integer) As Boolean

        ' Must use the same condition as in Pre. The extensible div closes first, then the panel
        ' div that Pre always opens.
        If Me.m_extensibleChecked And Not m_kernel.isjQueryMobileVersion() Then
            fio.WriteString("    </div>")
        End If
        fio.WriteString("</div>")

        Return True
    End Function

    ''' <summary>
    ''' On mobile, the panel is wrapped at runtime in an &lt;a&gt; with id userid_container. When
    ''' branch 0 of the object links somewhere, that anchor gets the link URL and its jQuery
    ''' transition. On desktop, wrapString stays empty and strTempl is built but only written in the
    ''' mobile branch.
    ''' </summary>
    Public Overrides Function ExportToDHTML(fio As KernFileIO.KernFileIO, userid As String, strBaseParam As String) As Boolean

        Dim wrapString As String = ""
        Dim strTempl As String
        If m_kernel.isjQueryMobileVersion() Then
            wrapString = wrapString & "<a id=""" & userid & "_container"" class=""element-container"""
            Dim caWrap As LMHypKernelWrp10.CLMBranch = Nothing
            m_objectwrp.GetBranch(0, caWrap)
            If caWrap.IsBranchingSomewhere() Then
                Dim jqmUrl As String = caWrap.GetLinkToForjQuery()
                wrapString = wrapString & " href=""" & jqmUrl & """ data-transition=""" & caWrap.jQEffect & """"
            End If
            wrapString = wrapString & "></a>"
        End If

        strTempl = "$(""#" & userid & """).wrap($('" & wrapString & "'));"
        ' The container is sized from the panel's rendered height when the page script runs,
        ' because a docked auto-height panel has no fixed height in the CSS.
        If m_objectwrp.DockInParent AndAlso m_objectwrp.autoheight Then
            strTempl = strTempl & " $(""#" & userid & "_container"").height($(""#" & userid & """).height());"
        End If

        If m_kernel.isjQueryMobileVersion() Then
            fio.WriteString(strBaseParam)
            fio.WriteString(strTempl)
        Else
            ' Desktop panels are registered through LMDiv with the base parameters.
            fio.WriteString("LMObjects[objindex++] = LMDiv(" & strBaseParam & ");")
            If Me.m_extensibleChecked Then
                ' Extensible panels are moved to be direct children of body, matching the
                ' page-wide absolute placement written by ExportCSSObject.
                fio.WriteString("$('#" & userid & "').detach().appendTo('body');")
                If Not m_objectwrp.floating = 0 And Not Me.m_dockingEnabled Then
                    ' A floating panel takes its runtime top from the placeholder's position,
                    ' replacing the design-time top written in the CSS.
                    fio.WriteString("$('#" & userid & "').css('top',$('#" & userid & "_placeholder').position().top +'px')")
                End If
            End If
            ' Docked panels are also moved under body; the extensible case has already done this
            ' above, so the move is never written twice.
            If Me.m_dockingEnabled And Not Me.m_extensibleChecked Then
                fio.WriteString("$('#" & userid & "').detach().appendTo('body');")
            End If
        End If
        Return True
    End Function

    Public Overrides Function GetPresetName() As String
        Return ("Panel")
    End Function

    Public Overrides Function GetPropertyClass() As Object
        Return (Me.m_netcomclass)
    End Function

    Overloads Overrides Sub CopyFrom(obj As CLMManageObject)
        Dim objectFrom As OBJPanel
        ' CType throws if obj is not an OBJPanel.
        objectFrom = CType(obj, OBJPanel)
        Me.m_BackgroundColor1 = objectFrom.m_BackgroundColor1
        Me.m_BackgroundColor2 = objectFrom.m_BackgroundColor2
        Me.m_GradientStyle = objectFrom.m_GradientStyle
        Me.m_dockingEnabled = objectFrom.m_dockingEnabled
        Me.m_dockingPosition = objectFrom.m_dockingPosition
        Me.m_extensibleChecked = objectFrom.m_extensibleChecked
        Me.m_extensibleEnabled = objectFrom.m_extensibleEnabled
        ' Runs after m_extensibleChecked has been copied, so the full-width state follows the
        ' source panel; it uses this panel's own kernel.
        Me.SetIsFullWidth(m_kernel, m_extensibleChecked)
        Me.m_BodyBGFilename = objectFrom.m_BodyBGFilename
        Me.m_BodyBGBitmapKeepRatio = objectFrom.m_BodyBGBitmapKeepRatio
    End Sub

    ''' <summary>
    ''' Desktop panels start at 480x480, matching the min_height set in Init, and mobile panels
    ''' start at 320x100.
    ''' </summary>
    Public Overrides Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        If Not m_kernel.isjQueryMobileVersion() Then
            w = 480
            h = 480
        Else
            w = 320
            h = 100
        End If
    End Sub

    ''' <summary>
    ''' One TabPanel is cached per DLL name in m_tabelems. A cached one is rebound to this panel
    ''' through Reset instead of being rebuilt, then added to the given tab page.
    ''' </summary>
    Overrides Sub ShowTabElement(tab As TabPage)
        Dim tabpanel As TabPanel
        Dim tabkey As String = m_objectwrp.dllname
        If Not (m_tabelems.ContainsKey(tabkey)) Then
            tabpanel = New TabPanel(Me, m_objectwrp)
            tabpanel.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
            tabpanel.ForeColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.WindowText)
            tabpanel.Init()
            m_tabelems.Add(tabkey, tabpanel)
        Else
            tabpanel = m_tabelems(tabkey)
            tabpanel.Reset(Me, m_objectwrp)
        End If
        tab.Controls.Add(tabpanel)
    End Sub

    Overrides Sub SetTabOptions(tab As Object)
        ' tab is late-bound, so these calls are resolved at run time against whatever object the
        ' host passes.
        tab.Init(m_objectwrp, "Panel")
        tab.Visible = True
    End Sub

    Overrides Sub SetTabActions(tab As Object)
        Dim eventsname() As String
        Dim eventsdescription() As String
        m_objectwrp.GetEventsName(eventsname)
        m_objectwrp.GetEventsDescription(eventsdescription)
        ' Hands the wrapper's event names and descriptions to the actions tab.
        tab.Init(m_objectwrp, "", True, True, eventsname, eventsdescription)
        tab.Visible = True
    End Sub

    Overrides Sub SetTabRollOver(tab As Object)
        tab.Init(m_objectwrp, "")
        tab.Visible = True
    End Sub

    Overrides Function GetTabLink(tab As Object) As Object
        Return tab
    End Function

    Overrides Sub SetTabPosition(tab As Object)
        tab.InitTP(m_objectwrp, True, True, True, True, True, True, True, True, True)
        tab.Visible = True
    End Sub

    ''' <summary>
    ''' Brush for the designer preview, built over the rectangle frx, fry, frw, frh. Styles 1 to 4
    ''' are linear with gamma correction, from the first point (col1) to the second (col2). A style
    ''' with no Case returns Nothing.
    ''' </summary>
    Private Function GetBrush(GradientStyle As Integer, col1 As System.Drawing.Color, col2 As System.Drawing.Color, frx As Integer, fry As Integer, frw As Integer, frh As Integer) As Brush
        Dim b As Brush = Nothing
        Dim gp As Drawing2D.GraphicsPath
        Dim lgb As Drawing2D.LinearGradientBrush
        Dim pgb As Drawing2D.PathGradientBrush
        Select Case GradientStyle
            Case 0
                b = New SolidBrush(col1)
            Case 1
                lgb = New Drawing2D.LinearGradientBrush(New Point(frx, fry), New Point(frx + frw, fry), col1, col2)
                lgb.GammaCorrection = True
                b = lgb
            Case 2
                lgb = New Drawing2D.LinearGradientBrush(New Point(frx, fry), New Point(frx, fry + frh), col1, col2)
                lgb.GammaCorrection = True
                b = lgb
            Case 3
                lgb = New Drawing2D.LinearGradientBrush(New Point(frx, fry), New Point(frx + frw, fry + frh), col1, col2)
                lgb.GammaCorrection = True
                b = lgb
            Case 4
                ' Style 4 runs from the bottom-left corner to the top-right, like "to top right"
                ' in the CSS.
                lgb = New Drawing2D.LinearGradientBrush(New Point(frx, fry + frh), New Point(frx + frw, fry), col1, col2)
                lgb.GammaCorrection = True
                b = lgb
            Case 5
                ' Radial style: a circle whose radius is half the rectangle's diagonal, shifted so
                ' that its centre sits on the rectangle's centre. For 300x400 the radius is
                ' sqrt(22500 + 40000) = 250, the circle is 500x500 at frx, fry, and the shift is
                ' (150 - 250, 200 - 250) = (-100, -50). The circle then passes exactly through all
                ' four corners.
                gp = New Drawing2D.GraphicsPath()
                Dim radius As Double = Math.Sqrt(frw * frw / 4 + frh * frh / 4)
                gp.AddEllipse(New Rectangle(frx, fry, Int(2 * radius), Int(2 * radius)))
                pgb = New Drawing2D.PathGradientBrush(gp)
                pgb.CenterColor = col1
                pgb.SurroundColors = New Color() {col2}
                Dim centerPt As PointF = pgb.CenterPoint
                centerPt.X = frx + radius
                centerPt.Y = fry + radius
                pgb.CenterPoint = centerPt
                centerPt.X = Int(frw / 2 - radius)
                centerPt.Y = Int(frh / 2 - radius)
                pgb.TranslateTransform(centerPt.X, centerPt.Y)
                b = pgb
        End Select
        Return b
    End Function

    Overrides Sub GetAnchorFlags(ByRef bMove As Boolean, ByRef bForceProportional As Boolean, ByRef bLeft As Boolean, ByRef bTop As Boolean, ByRef bRight As Boolean, ByRef bBottom As Boolean)
        ' Defers entirely to the base class; the panel adds no anchoring rules of its own.
        MyBase.GetAnchorFlags(bMove, bForceProportional, bLeft, bTop, bRight, bBottom)
    End Sub

    ''' <summary>
    ''' Moves the panel in the editor to match m_dockingPosition, using the page object (found by
    ''' name) as the reference area. For POS_CENTER_CENTER on a 1000-wide page with a 300-wide
    ''' panel, x = 500 - 150 = 350. If the page cannot be found, nothing changes.
    ''' </summary>
    Public Sub ReflectDockingPosition()
        Dim parent As CLMObject
        Dim pageName As String = m_kernel.GetPageObjectName()
        m_kernel.GetObjectFromName(pageName, parent)
        If parent Is Nothing Then
            Exit Sub
        End If
        Select Case m_dockingPosition
            Case DockingPosition.POS_CENTER_CENTER
                m_objectwrp.x = parent.w / 2 - m_objectwrp.w / 2
                m_objectwrp.y = parent.h / 2 - m_objectwrp.h / 2
            Case DockingPosition.POS_CENTER_LEFT
                m_objectwrp.x = 0
                m_objectwrp.y = parent.h / 2 - m_objectwrp.h / 2
            Case DockingPosition.POS_TOP_CENTER
                m_objectwrp.x = parent.w / 2 - m_objectwrp.w / 2
                m_objectwrp.y = 0
            Case DockingPosition.POS_CENTER_RIGHT
                m_objectwrp.x = parent.w - m_objectwrp.w
                m_objectwrp.y = parent.h / 2 - m_objectwrp.h / 2
            Case DockingPosition.POS_BOTTOM_CENTER
                m_objectwrp.x = parent.w / 2 - m_objectwrp.w / 2
                m_objectwrp.y = parent.h - m_objectwrp.h
            Case DockingPosition.POS_TOP_LEFT
                m_objectwrp.x = 0
                m_objectwrp.y = 0
            Case DockingPosition.POS_TOP_RIGHT
                m_objectwrp.x = parent.w - m_objectwrp.w
                m_objectwrp.y = 0
            Case DockingPosition.POS_BOTTOM_LEFT
                m_objectwrp.x = 0
                m_objectwrp.y = parent.h - m_objectwrp.h
            Case DockingPosition.POS_BOTTOM_RIGTH
                m_objectwrp.x = parent.w - m_objectwrp.w
                m_objectwrp.y = parent.h - m_objectwrp.h
        End Select

        ' Both notifications follow the move so the kernel refreshes the property view and the
        ' layout.
        m_kernel.ReflectPropertyChange(m_objectwrp.objectname)
        m_kernel.ReflectSizeChange(m_objectwrp.objectname)
    End Sub

    ''' <summary>
    ''' Empty on purpose here: scrolling the view does not change the panel.
    ''' </summary>
    Public Overrides Sub ViewScrollNotify(x As Integer, y As Integer)
    End Sub

    Overrides Sub OnParentChanged()
        ' Only a panel placed directly on the page may be extensible. Any other parent also
        ' unticks the option, so Save will then write False.
        If (Me.IsParentThePage()) Then
            Me.m_extensibleEnabled = True
        Else
            Me.m_extensibleChecked = False
            Me.m_extensibleEnabled = False
        End If
        RaiseEvent OnParentChange()
    End Sub

    Function IsParentThePage() As Boolean
        Dim parentObject As CLMObject = CType(m_objectwrp.GetParentObject(), LMHypKernelWrp10.CLMObject)
        If (parentObject Is Nothing) Then
            Return False
        End If
        ' A case-insensitive compare of the parent's DLL name; a parent of any other kind, or
        ' none, gives False.
        If (parentObject.dllname.ToUpper() = "LMPAGE.DLL") Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The base applies its keys first, then the panel's keys. "NULL" for text and "-1" for the
    ''' gradient leave a field as it is. An exception on any key silently skips the remaining ones,
    ''' e.g. a non-numeric GradientStyle means DivBgImg is not applied.
    ''' </summary>
    Protected Overrides Sub ApplyPropertyBagToObject(ByRef jsonDataContent As LitJson.JsonData)
        MyBase.ApplyPropertyBagToObject(jsonDataContent)
        Try


            If jsonDataContent.Contains("BackgroundColor1") Then
                If CStr(jsonDataContent("BackgroundColor1")) <> "NULL" Then
                    m_BackgroundColor1 = CStr(jsonDataContent("BackgroundColor1"))
                End If
            End If

            If jsonDataContent.Contains("BackgroundColor2") Then
                If CStr(jsonDataContent("BackgroundColor2")) <> "NULL" Then
                    m_BackgroundColor2 = CStr(jsonDataContent("BackgroundColor2"))
                End If
            End If

            If jsonDataContent.Contains("GradientStyle") Then
                If CStr(jsonDataContent("GradientStyle")) <> "-1" Then
                    m_GradientStyle = CInt(jsonDataContent("GradientStyle").ToString)
                End If
            End If

            If jsonDataContent.Contains("DivBgImg") Then
                If CStr(jsonDataContent("DivBgImg")) <> "NULL" Then
                    m_BodyBGFilename = m_kernel.FileToAbsolutePath(CStr(jsonDataContent("DivBgImg")))
                    ' The absolute path is normalised to backslashes, the form that Load's paths
                    ' and the image-name handling work with.
                    m_BodyBGFilename = m_BodyBGFilename.Replace("/", "\")
                End If
            End If
        Catch
        End Try
    End Sub

End Class
