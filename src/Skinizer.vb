''' <summary>
''' Applies a skin to the main window. Images are loaded from the skin folder when they are present.
''' Then each named control's colors and font are overridden from key/value settings held in
''' GlobalVariable.Skinization. Every lookup goes through StringParser.getConfigValueByKey, using a
''' key built from the lowercased control name plus a property suffix. Any property without a
''' setting keeps the control's current value.
''' </summary>
Module Skinizer


    Sub startSkinization()
        Dim Directory As String = "updater_skins"
        Dim destPath As String = Nothing
        destPath = GlobalVariable.base_path & "\" & Directory & "\" & GlobalVariable.skin & "\background.jpg"

        If isFileExist(destPath) = True Then
            ' If the file cannot be decoded, getImageFromFile returns Nothing and the form's
            ' background image is cleared.
            MainForm.BackgroundImage = getImageFromFile(destPath)
        End If
        destPath = GlobalVariable.base_path & "\" & Directory & "\" & GlobalVariable.skin & "\program_logo.bmp"

        If isFileExist(destPath) = True Then
            MainForm.pbProgramLogo.Image = getImageFromFile(destPath)
        End If
        ' The form itself is styled first, then each label, all through the same key scheme.
        setFormsElements(MainForm)
        setFormsElements(MainForm.lblProgramName)
        setFormsElements(MainForm.lblItems)
        setFormsElements(MainForm.lblStatusValue)
        setFormsElements(MainForm.lblItemsCounter)
        setFormsElements(MainForm.lblNeedUpdate)
        setFormsElements(MainForm.lblUploadAllowed)
        setFormsElements(MainForm.lblTimeRemain)

    End Sub

    Private Function getImageFromFile(ByVal img_path As String) As Image
        Try
            ' ReadAllBytes closes the file right away, and the new Bitmap copies the decoded
            ' image, so the result does not rely on the file or the stream.
            Return New Bitmap(Image.FromStream(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(img_path))))
        Catch ex As Exception
            ' Any read or decode failure, including a missing file, yields Nothing instead of
            ' raising an exception.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' FormElement is late bound, so any object with Name, BackColor, ForeColor and Font works. For
    ''' example, the label lblItems with suffix "bgcolor" gives the key "lblitemsbgcolor".
    ''' </summary>
    Public Sub setFormsElements(ByRef FormElement As Object)
        Dim bold As Boolean
        Dim italic As Boolean
        Dim underline As Boolean
        Dim bgcolor As String()
        Dim fgcolor As String()
        Dim fontName As String
        Dim size As Single
        Dim element_name As String = LCase(FormElement.Name())
        Dim temp As String
        temp = StringParser.getConfigValueByKey(GlobalVariable.Skinization.getParsedByKeyValue, element_name & "bgcolor")
        ' An empty value compares equal to Nothing here, so it is treated the same as a missing
        ' key.
        If temp <> Nothing Then
            ' Values are written as "R;G;B", so "255;128;0" gives Color.FromArgb(255, 128, 0). At
            ' least three parts are needed, each from 0 to 255.
            bgcolor = Split(temp, ";")
            FormElement.BackColor = Color.FromArgb(bgcolor(0), bgcolor(1), bgcolor(2))
        End If
        temp = StringParser.getConfigValueByKey(GlobalVariable.Skinization.getParsedByKeyValue, element_name & "color")
        If temp <> Nothing Then
            fgcolor = Split(temp, ";")
            FormElement.ForeColor = Color.FromArgb(fgcolor(0), fgcolor(1), fgcolor(2))
        End If


        fontName = StringParser.getConfigValueByKey(GlobalVariable.Skinization.getParsedByKeyValue, element_name & "font")
        If fontName = Nothing Then
            fontName = FormElement.Font.Name()
        End If

        ' A missing key converts to 0 when stored in the Single, so both a missing size and a size
        ' of "0" fall back to the current font size.
        size = StringParser.getConfigValueByKey(GlobalVariable.Skinization.getParsedByKeyValue, element_name & "size")
        If size = Nothing Then
            size = FormElement.Font.Size()
        End If

        temp = StringParser.getConfigValueByKey(GlobalVariable.Skinization.getParsedByKeyValue, element_name & "bold")
        If temp = Nothing Then
            bold = FormElement.Font.Bold
        Else
            ' Only "1" turns the style on, and any other non-empty value turns it off.
            If temp = "1" Then
                bold = True
            Else : bold = False
            End If
        End If

        temp = StringParser.getConfigValueByKey(GlobalVariable.Skinization.getParsedByKeyValue, element_name & "italic")
        If temp = Nothing Then
            italic = FormElement.Font.Italic
        Else
            If temp = "1" Then
                italic = True
            Else : italic = False
            End If
        End If

        temp = StringParser.getConfigValueByKey(GlobalVariable.Skinization.getParsedByKeyValue, element_name & "underline")
        If temp = Nothing Then
            underline = FormElement.Font.Underline
        Else
            If temp = "1" Then
                underline = True
            Else : underline = False
            End If
        End If
        ' The three flags select one of eight FontStyle combinations. Other style bits of the
        ' current font, such as strikeout, are not carried over.
        If bold = True Then
            If italic = True Then
                If underline = True Then
                    FormElement.Font = New Font(fontName, size, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline)
                Else
                    FormElement.Font = New Font(fontName, size, FontStyle.Bold Or FontStyle.Italic)
                End If
            Else
                If underline = True Then
                    FormElement.Font = New Font(fontName, size, FontStyle.Bold Or FontStyle.Underline)
                Else
                    FormElement.Font = New Font(fontName, size, FontStyle.Bold)
                End If
            End If
        Else
            If italic = True Then
                If underline = True Then
                    FormElement.Font = New Font(fontName, size, FontStyle.Italic Or FontStyle.Underline)
                Else
                    FormElement.Font = New Font(fontName, size, FontStyle.Italic)
                End If
            Else
                If underline = True Then
                    FormElement.Font = New Font(fontName, size, FontStyle.Underline)
                Else
                    FormElement.Font = New Font(fontName, size, FontStyle.Regular)
                End If
            End If
        End If

    End Sub
End Module
