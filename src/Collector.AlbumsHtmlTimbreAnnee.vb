' Builds the HTML fragment that places one stamp on an absolutely positioned album page: its
' photo, optional count labels, a number caption, a black backdrop or frame, and a text block, all
' at sX, sY multiplied by dCoeff. The photo is measured first, and its scaled size drives the size
' and placement of every later layer. When the photo file exceeds 65536 bytes, a JPEG thumbnail is
' written beside it and shown in its place. Text font and the size factor d2 come from the
' sPoliceTextes field. When text is emitted, the stamp's key and counts are also recorded in
' TimbresAnnéeAffichée, which grows by one column per such call.
Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Font family name written into every font face attribute; substrings of it also pick the text
    ''' size factor d2.
    ''' </summary>
    Private sPoliceTextes As Object

    Public Function GenerateHtmlTimbreAnnee(ByVal nNbTbrTotal As Integer, ByVal nNbOblitere As Integer,
                                            ByVal sDescription As String, ByVal sCouleur As String, ByVal dCoeff As Double,
                                            ByVal sNumero As String, ByVal sAnnee As String, ByVal sPays As String, ByVal sX As Integer, ByVal sY As Integer,
                                            ByVal bNumerotation As Boolean, ByVal bEncadrement As Boolean, ByVal bFondNoir As Boolean,
                                            ByVal bPhotos As Boolean, ByVal bClasses As Boolean, ByVal bTexte As Boolean, ByVal bZoom As Boolean,
                                            ByVal sCoteNeuf As String, ByVal sCoteOblit As String, ByVal sObservation As String, ByVal sAlbum As String, ByVal sPage As String,
                                            ByVal sImpression As String, ByVal sDentelure As String, ByVal sValeur As String, ByVal sClé As String, ByVal bEnNoirEtBlanc As Boolean) As Object

        Dim sHTMLAChargerTemp As Object
        sHTMLAChargerTemp = ""

        ' -----------Photo----------
        Dim sNomPays As String = sNumero
        Dim d As Double
        ' sNumeroPhoto is the photo's file name, reused for the thumbnail, while sNomPays from
        ' here on holds the relative photo path that the HTML will reference.
        Dim sNumeroPhoto = "N" + sNomPays + ".jpg"
        sNomPays = "Photos/" + sPays + "/N" + sNomPays + ".jpg"

        ' A missing photo falls back to the shared placeholder image, both for measuring and for
        ' display.
        If Not System.IO.File.Exists(Me.Dossier_Appli & "/" & sNomPays) Then
            sNumeroPhoto = "MANQUANT.JPG"
            sNomPays = "Photos/MANQUANT.JPG"
        End If
        ' Keeps the full-size photo path for the zoom tooltip before sNomPays may be redirected to
        ' the thumbnail.
        Dim sNomPays2 As String = sNomPays
        Dim sCheminComplet As String = Me.Dossier_Appli & "/" & sNomPays
        Dim sCheminCompletMiniature As String = Me.Dossier_Appli & "/Miniatures/" & sPays

        ' The per-country thumbnail folder is created on every call, whether or not a thumbnail
        ' ends up being needed.
        If Not System.IO.Directory.Exists(sCheminCompletMiniature) Then
            System.IO.Directory.CreateDirectory(sCheminCompletMiniature)
        End If

        ' lit la photo pour en déterminer la taille
        Dim fs As New System.IO.FileStream(sCheminComplet, IO.FileMode.Open, IO.FileAccess.Read)
        Dim nLargeur As Integer
        Dim nHauteur As Integer
        Dim bPhotoOK As Boolean
        Try
            ImportImage = CType(System.Drawing.Image.FromStream(fs), System.Drawing.Bitmap)
            ' Only source files larger than 65536 bytes are displayed from a thumbnail bounded to
            ' 320x320; a thumbnail that already exists is reused as it is.
            If fs.Length > 65536 Then   ' limite la taille des images à 65 ko (donc 320x320)
                If Not System.IO.File.Exists(sCheminCompletMiniature & "/" & sNumeroPhoto) Then   ' ne crée la miniature que si elle n'existe pas
                    Dim imgOriginale As System.Drawing.Image = ImportImage
                    ImportImage = RedimImage(imgOriginale, 320, 320)
                    ' RedimImage may hand back the same image, so the original is disposed only
                    ' when a new one was returned, to avoid disposing the image about to be saved.
                    If ImportImage IsNot imgOriginale Then imgOriginale.Dispose()
                    ImportImage.Save(sCheminCompletMiniature & "/" & sNumeroPhoto, System.Drawing.Imaging.ImageFormat.Jpeg)
                End If
                sNomPays = "Miniatures/" & sPays & "/" & sNumeroPhoto
            End If

            ' When the thumbnail already existed, these are the dimensions of the original photo
            ' rather than the thumbnail; only the aspect ratio matters below.
            nLargeur = ImportImage.Width
            nHauteur = ImportImage.Height
            ImportImage.Dispose()

            'nHauteur à 32, coeff variable
            d = 32 / nHauteur
            ' Width is scaled by the factor that brings the height to 32, and the assignment
            ' rounds it back to Integer: a 640x480 photo gives d = 0.0667, and 42.67 becomes 43,
            ' so the measured size is 43x32.
            nLargeur *= d
            nHauteur = 32
            bPhotoOK = True
        Catch ex As System.Exception
            ' On any failure reading the image, fixed 308x201 dimensions are used instead; since
            ' 308 > 70, the wide-photo branches apply below, and bPhotoOK = False suppresses the
            ' zoom tooltip.
            nLargeur = 308
            nHauteur = 201
            sNomPays = "Photos/MANQUANT.JPG"
            bPhotoOK = False
            Me.WebBrowser_Timbre.Navigate(New System.Uri("about:blank"))
            MsgBox("Une erreur d'accès aux images des timbres est intervenue lors de leur affichage par Année dans Catalogues-Collection ou l'Album Virtuel." & vbNewLine & vbNewLine _
                   & "Quittez puis relancez PHILA-Collector après confirmation.", MsgBoxStyle.Information, "Erreur d'accès aux images")
        End Try
        ' The stream is closed only after the bitmap has been measured and disposed, because an
        ' image loaded from a stream needs that stream open while it is in use.
        fs.Close()

        'coeff variable
        Dim d2 As Double = 3.5
        ' The base size factor of 3.5 drops to 3.2 for three named fonts and rises to 3.7 for
        ' Garamond, which is tested last and so wins if a name matches both; text sizes are
        ' CInt(d2 * dCoeff), e.g. 3.5 * 4 = 14px.
        If InStr(sPoliceTextes, "Verdana") Or InStr(sPoliceTextes, "Reference") Or InStr(sPoliceTextes, "Tahoma") Then d2 = 3.2
        If InStr(sPoliceTextes, "Garamond") Then d2 = 3.7

        If bPhotos = True Then
            ' The photo layer sits at z-index 10, above the backdrop (1) and frame (0) layers
            ' emitted further down.
            sHTMLAChargerTemp = sHTMLAChargerTemp & "<div style='position:absolute; left:" & CInt(sX * dCoeff) & "px; top:" & CInt(sY * dCoeff) & "px; z-index:10'>"

            Dim sFiltrerOpacity As String = "alpha(opacity=100);"
            ' An unowned stamp (total 0) is drawn at 75% opacity, but only when count labels are
            ' also being shown.
            If nNbTbrTotal = 0 And bClasses = True Then
                'filtre opacity 75% si le timbre n'est pas possédé dans Album Virtuel
                sFiltrerOpacity = "alpha(opacity=75);"
            End If

            ' Tooltip magnification factor: narrow photos are enlarged 9 times and wide ones 6
            ' times, applied to the measured size with height 32.
            Dim sPopupX As Object = 9
            If nLargeur > 70 Then sPopupX = 6

            ' The src path uses backslash separators. Wide photos are pinned to a width of
            ' 65*dCoeff and narrower ones to a height of 32*dCoeff, and the browser keeps the
            ' aspect ratio in each case.
            sHTMLAChargerTemp = sHTMLAChargerTemp & "<img src=""" & sNomPays.Replace("/", "\")
            If nLargeur > 70 Then sHTMLAChargerTemp = sHTMLAChargerTemp & """ width=" & CInt(65 * dCoeff) Else sHTMLAChargerTemp = sHTMLAChargerTemp & """ height=" & CInt(nHauteur * dCoeff)

            ' The tooltip call gets the full-size photo path, a caption and the popup size. Single
            ' quotes become \' and double quotes become \'\', so the caption stays inside a
            ' single-quoted script string within a double-quoted attribute. A 43x32 photo gets a
            ' 387 by 288 popup.
            If bZoom = True And bPhotoOK = True Then sHTMLAChargerTemp = sHTMLAChargerTemp _
                            & " onmouseover=""doTooltip(event,'" & sNomPays2.Replace("'", "\'") & "','" & sPays.Replace("'", "\'") _
                            & " / " & sAnnee.Replace("'", "\'") & " / n° " & sNumero.Replace("'", "\'") + " - " + sDescription.Replace("'", "\'").Replace("""", "\'\'") + " - " + sCouleur.Replace("'", "\'").Replace("""", "\'\'") _
                            & "','" & nLargeur * sPopupX & "','" & nHauteur * sPopupX & "')"" onmouseout=""hideTip()"""
            ' In black-and-white mode, gray is placed ahead of the opacity filter in the same
            ' legacy filter property.
            If bEnNoirEtBlanc = True Then
                sHTMLAChargerTemp = sHTMLAChargerTemp & " style=""filter: gray " & sFiltrerOpacity & """>"
            Else
                sHTMLAChargerTemp = sHTMLAChargerTemp & " style=""filter: " & sFiltrerOpacity & """>"
            End If

            sHTMLAChargerTemp = sHTMLAChargerTemp & "<br><br></div>"
        End If

        If bClasses = True Then
            ' The count block is offset 9 units left and 1 unit up from the photo position before
            ' scaling.
            sHTMLAChargerTemp = sHTMLAChargerTemp _
                    & "<div style='position:absolute; left:" & CInt((sX - 9) * dCoeff) & "px; top:" & CInt((sY - 1) * dCoeff) & "px'>"
            'Nombre de timbres neufs et oblitérés
            sHTMLAChargerTemp = sHTMLAChargerTemp _
                    & "<font face='" & Me.sPoliceTextes & "' color='black' style='" _
                    & "font-size:" & CInt(d2 * dCoeff) & "px; " _
                    & "font-weight:bold;line-height:14px'>" _
                    & "<u>N**</u><br>"
            ' The N** (mint) count is the total minus the obliterated count. Element ids carry
            ' sClé, so each stamp's counters get distinct ids on the page.
            sHTMLAChargerTemp = sHTMLAChargerTemp _
                    & "<font color='black' style='font-weight:normal'><div id='xNBNEUF" & sClé & "'>x" & nNbTbrTotal - nNbOblitere & "</div></font>"
            sHTMLAChargerTemp = sHTMLAChargerTemp _
                    & "<br><u>Obl.</u><br>"
            sHTMLAChargerTemp = sHTMLAChargerTemp _
                    & "<font color='black' style='font-weight:normal'><div id='xNBOBLIT" & sClé & "'>x" & nNbOblitere & "</div></font>"
            sHTMLAChargerTemp = sHTMLAChargerTemp _
                    & "</font></div>"
        End If

        If bNumerotation = True Then
            sHTMLAChargerTemp = sHTMLAChargerTemp _
                    & "<div id='image' style='position:absolute; left:" & CInt(sX * dCoeff) & "px; top:"
            ' The caption top is the photo top plus the displayed photo height plus 2px. Wide
            ' photos are shown at a width of 65*dCoeff, so their displayed height is
            ' nHauteur*dCoeff*65/nLargeur; for a measured 96x32 and dCoeff 2 that is 32*2*65/96 ≈
            ' 43.
            If nLargeur > 70 Then ' si photo plus large que 70 pixels
                sHTMLAChargerTemp = sHTMLAChargerTemp & CInt(sY * dCoeff) + CInt(nHauteur * dCoeff * 65 / nLargeur) + 2 & "px; z-index:1; width=100px;'>"
            Else
                sHTMLAChargerTemp = sHTMLAChargerTemp & CInt(sY * dCoeff) + CInt(nHauteur * dCoeff) + 2 & "px; z-index:2; width=100px;'>"
            End If
            sHTMLAChargerTemp = sHTMLAChargerTemp _
                    & "<left><font face='" & sPoliceTextes & "' STYLE='font-size:" & CInt(d2 * dCoeff) & "px' color=black>"
            sHTMLAChargerTemp = sHTMLAChargerTemp _
                    & sNumero
            sHTMLAChargerTemp = sHTMLAChargerTemp _
                    & "</font></center></div>"
        End If

        If bFondNoir = True Then
            ' The black backdrop starts 1px up and left of the photo and is 4px wider and 2px
            ' taller. It sits under the photo at z-index 1 and uses the same wide/narrow size
            ' rules as the photo.
            sHTMLAChargerTemp = sHTMLAChargerTemp & "<div id='image' style='position:absolute;left:" & CInt(sX * dCoeff) - 1 & "px; top:" & CInt(sY * dCoeff) - 1 & "px; z-index:1; "
            If nLargeur > 70 Then
                sHTMLAChargerTemp = sHTMLAChargerTemp & "Width=" & CInt(65 * dCoeff) + 4 & "px; "
                sHTMLAChargerTemp = sHTMLAChargerTemp & "height=" & CInt(nHauteur * dCoeff * 65 / nLargeur) + 2 & "px'>"
                sHTMLAChargerTemp = sHTMLAChargerTemp & "<img src=Photos/BLACK.JPG width=" & CInt(65 * dCoeff) + 4 & "px; "
                sHTMLAChargerTemp = sHTMLAChargerTemp & "height=" & CInt(nHauteur * dCoeff * 65 / nLargeur) + 2 & "px; >"
                sHTMLAChargerTemp = sHTMLAChargerTemp & "</div>"
            Else
                sHTMLAChargerTemp = sHTMLAChargerTemp & "Width=" & CInt(nLargeur * dCoeff) + 4 & "px; "
                sHTMLAChargerTemp = sHTMLAChargerTemp & "height=" & CInt(nHauteur * dCoeff) + 2 & "px;'>"
                sHTMLAChargerTemp = sHTMLAChargerTemp & "<img src=Photos/BLACK.JPG width=" & CInt(nLargeur * dCoeff) + 4 & "px; "
                sHTMLAChargerTemp = sHTMLAChargerTemp & "height=" & CInt(nHauteur * dCoeff) + 2 & "px; >"
                sHTMLAChargerTemp = sHTMLAChargerTemp & "</div>"
            End If
        End If

        If bEncadrement = True Then
            ' The frame is two z-index 0 layers: a black one 3px out and 8x6 larger, then a white
            ' one 2px out and 6x4 larger. Because the white one comes later in the document it
            ' paints on top, leaving a 1px black line around a white margin on every side.
            sHTMLAChargerTemp = sHTMLAChargerTemp & "<div id='image' style='position:absolute; left:" & CInt(sX * dCoeff) - 3 & "px; top:" & CInt(sY * dCoeff) - 3 & "px; z-index:0; "
            If nLargeur > 70 Then
                sHTMLAChargerTemp = sHTMLAChargerTemp & "Width=" & CInt(65 * dCoeff) + 8 & "px; "
                sHTMLAChargerTemp = sHTMLAChargerTemp & "height=" & CInt(nHauteur * dCoeff * 65 / nLargeur) + 6 & "px;'>"
                sHTMLAChargerTemp = sHTMLAChargerTemp & "<img src=Photos/BLACK.JPG width=" & CInt(65 * dCoeff) + 8 & "px; "
                sHTMLAChargerTemp = sHTMLAChargerTemp & "height=" & CInt(nHauteur * dCoeff * 65 / nLargeur) + 6 & "px; >"
                sHTMLAChargerTemp = sHTMLAChargerTemp & "</div>"
            Else
                sHTMLAChargerTemp = sHTMLAChargerTemp & "Width=" & CInt(nLargeur * dCoeff) + 8 & "px; "
                sHTMLAChargerTemp = sHTMLAChargerTemp & "height=" & CInt(nHauteur * dCoeff) + 6 & "px;'>"
                sHTMLAChargerTemp = sHTMLAChargerTemp & "<img src=Photos/BLACK.JPG width=" & CInt(nLargeur * dCoeff) + 8 & "px; "
                sHTMLAChargerTemp = sHTMLAChargerTemp & "height=" & CInt(nHauteur * dCoeff) + 6 & "px; >"
                sHTMLAChargerTemp = sHTMLAChargerTemp & "</div>"
            End If
            sHTMLAChargerTemp = sHTMLAChargerTemp & "<div id='image' style='position:absolute; left:" & CInt(sX * dCoeff) - 2 & "px; top:" & CInt(sY * dCoeff) - 2 & "px; z-index:0; "
            If nLargeur > 70 Then
                sHTMLAChargerTemp = sHTMLAChargerTemp & "Width=" & CInt(65 * dCoeff) + 6 & "px; "
                sHTMLAChargerTemp = sHTMLAChargerTemp & "height=" & CInt(nHauteur * dCoeff * 65 / nLargeur) + 4 & "px'>"
                sHTMLAChargerTemp = sHTMLAChargerTemp & "<img src=Photos/WHITE.JPG width=" & CInt(65 * dCoeff) + 6 & "px; "
                sHTMLAChargerTemp = sHTMLAChargerTemp & "height=" & CInt(nHauteur * dCoeff * 65 / nLargeur) + 4 & "px; >"
                sHTMLAChargerTemp = sHTMLAChargerTemp & "</div>"
            Else
                sHTMLAChargerTemp = sHTMLAChargerTemp & "Width=" & CInt(nLargeur * dCoeff) + 6 & "px; "
                sHTMLAChargerTemp = sHTMLAChargerTemp & "height=" & CInt(nHauteur * dCoeff) + 4 & "px;'>"
                sHTMLAChargerTemp = sHTMLAChargerTemp & "<img src=Photos/WHITE.JPG width=" & CInt(nLargeur * dCoeff) + 6 & "px; "
                sHTMLAChargerTemp = sHTMLAChargerTemp & "height=" & CInt(nHauteur * dCoeff) + 4 & "px; >"
                sHTMLAChargerTemp = sHTMLAChargerTemp & "</div>"
            End If
        End If

        If bTexte = True Then
            ' The value is formatted as currency with two decimals and then parsed back with CDbl
            ' to test for zero; the formatted string is what gets displayed.
            Dim nValeurAffichee As Object = FormatCurrency(sValeur, 2, , True, True)
            Dim dValeurAffichee As Object = CDbl(nValeurAffichee)
            sValeur = ""

            Select Case dValeurAffichee
                Case 0
                    ' A zero value with no stamp owned leaves sValeur empty, so nothing follows
                    ' the count text.
                    If nNbTbrTotal = 1 Then
                        sValeur = "<b>non valorisé.</b>"
                    ElseIf nNbTbrTotal > 1 Then
                        sValeur = "<b>non valorisés.</b>"
                    End If
                Case Else
                    If nNbTbrTotal < 2 Then
                        sValeur = "valorisé à " + nValeurAffichee + "."
                    Else
                        sValeur = "valorisés à " + nValeurAffichee + "."
                    End If
            End Select

            ' In the want-list and offer-list views, chosen by the list box text, this wording
            ' replaces the earlier one regardless of the value, even a zero one.
            If ListBox_PaysAlbum.Text = "MANCOLISTE" Then
                If nNbTbrTotal < 2 Then
                    sValeur = "recherché à " + nValeurAffichee + "."
                Else
                    sValeur = "recherchés à " + nValeurAffichee + "."
                End If
            End If

            If ListBox_PaysAlbum.Text = "DISPOLISTE" Then
                If nNbTbrTotal < 2 Then
                    sValeur = "proposé à " + nValeurAffichee + "."
                Else
                    sValeur = "proposés à " + nValeurAffichee + "."
                End If
            End If

            Dim sNbTimbresT As String
            Dim sNbTimbresN As String
            Dim sNbTimbresO As String

            ' Each count below uses a "none" wording at 0 and the singular form below 2.
            If nNbTbrTotal = 0 Then
                sNbTimbresT = "Aucun timbre possédé."
            Else
                If nNbTbrTotal < 2 Then
                    sNbTimbresT = nNbTbrTotal & " timbre"
                Else
                    sNbTimbresT = nNbTbrTotal & " timbres"
                End If
            End If

            If nNbOblitere = 0 Then
                sNbTimbresO = "aucun oblitéré"
            Else
                If nNbOblitere < 2 Then
                    sNbTimbresO = nNbOblitere & " oblitéré"
                Else
                    sNbTimbresO = nNbOblitere & " oblitérés"
                End If
            End If

            If nNbTbrTotal - nNbOblitere = 0 Then
                sNbTimbresN = "Aucun neuf"
            Else
                If nNbTbrTotal - nNbOblitere < 2 Then
                    sNbTimbresN = (nNbTbrTotal - nNbOblitere) & " neuf"
                Else
                    sNbTimbresN = (nNbTbrTotal - nNbOblitere) & " neufs"
                End If
            End If

            ' The text block starts 75 units right of the photo position and is 120 units wide,
            ' both scaled by dCoeff.
            sHTMLAChargerTemp = sHTMLAChargerTemp _
                    & "<div id='image' style='position:absolute; left:" & CInt((75 + sX) * dCoeff) & "px; top:" & CInt((sY - 1) * dCoeff) & "px; z-index:1; width= " & CInt(120 * dCoeff) & "px;'>"
            sHTMLAChargerTemp = sHTMLAChargerTemp _
                                & "<left><font face='" & sPoliceTextes & "' STYLE=' font-size:" & CInt(d2 * dCoeff) & "px' color=black>" _
                                & "<b><u>" & sPays & " - " & sAnnee & "</u></b> - n° " & sNumero + " - " & sCouleur & "<br>" _
                                & sDescription.Replace(vbCr, " ") _
                                & "<br>" _
                                & "Cotes N** " & FormatCurrency(sCoteNeuf, 2, , True, True) & ", Obl. " & FormatCurrency(sCoteOblit, 2, , True, True) & ". " _
                                & sNbTimbresT & " " & sValeur & "<br>"
            ' Without the count labels the mint/obliterated split would appear nowhere else, so it
            ' is added to the text here.
            If bClasses = False Then sHTMLAChargerTemp = sHTMLAChargerTemp & "<b>" & sNbTimbresN & " et " & sNbTimbresO & ".</b><br>"

            sHTMLAChargerTemp = sHTMLAChargerTemp _
                    & "Album " & sAlbum & ". " _
                    & "Page n° " & sPage & ".<br>" _
                    & "Impression " & sImpression & ". Dentelure " & sDentelure & ".<br>" _
                    & "<b><u>Observations :</u></b> " & sObservation.Replace(vbCr, " ") & "<br>" _
                    & "</font></left></div>"
            ' TimbresAnnéeAffichée has three rows (key, total, obliterated), and Length/3 - 1 is
            ' its last column. That column is filled, then an empty column is appended, so the
            ' array always ends with one blank column. From bounds (2, 0), Length 3 gives index 0,
            ' and the array becomes (2, 1). The array must already hold at least one column before
            ' the first call.
            Dim nIndice As Object = TimbresAnnéeAffichée.Length / 3 - 1
            TimbresAnnéeAffichée(0, nIndice) = sClé
            TimbresAnnéeAffichée(1, nIndice) = nNbTbrTotal
            TimbresAnnéeAffichée(2, nIndice) = nNbOblitere
            ReDim Preserve TimbresAnnéeAffichée(2, nIndice + 1)
        End If

        ' Only the string built above is returned. The array entry is added only when bTexte is
        ' set, so the number of recorded stamps can be lower than the number drawn.
        GenerateHtmlTimbreAnnee = sHTMLAChargerTemp
    End Function
End Class
