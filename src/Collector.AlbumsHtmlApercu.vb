' Builds a stock-book style HTML preview of the stamps of one year, for either a country or a lot,
' and returns the path of the written file. Stamp rows come from the Timbres table through the
' shared BddTimbres connection, which must be open on entry and is left open on a fresh connection
' at exit. For each stamp it picks a photo or a cached thumbnail, scales it to a display size and
' records everything in the MaxPays array. A second pass lays those records out as absolutely
' positioned images over grey strips, forty stamps per page, and writes them to Timbre.html in
' Dossier_Appli.
Option Explicit On

Imports System.Text
Imports System.DirectoryServices
Imports System.IO
Imports System.Security.Cryptography
Imports System.Media
Imports System.Data.OleDb
Imports System.Data.DataTable
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region " Code généré par le Concepteur Windows Form "

    ''' <summary>
    ''' The four flags work as follows: bNumerotation prints the number and copy count above each
    ''' stamp, bCadre fades stamps with no copies, bEnCollection keeps only stamps with copies, and
    ''' bEnNoirEtBlanc adds a gray filter.
    ''' </summary>
    Function GenerateHtmlApercu(ByVal sAnneeNumber As Int32, ByVal sPays As String, ByVal bNumerotation As Boolean, ByVal bCadre As Boolean, ByVal bEnCollection As Boolean, ByVal bEnNoirEtBlanc As Boolean)
        ' An empty string is returned when nothing is selected, the form is not ready or the
        ' stamp list cannot be read. Callers
        ' get no HTML file in that case.
        If Len(sAnneeNumber) = 0 Or sPays = Nothing Then Return ""
        If Start = 0 Then Return ""

        ' Row index is the field, column index the stamp: 0 number, 1 country or lot, 4 and 5
        ' display width and height, 6 relative image path, 7 copies held. Only the last dimension
        ' can grow with ReDim Preserve, hence this layout.
        Dim MaxPays(7, 0) As String
        Dim iNbTimbres As Integer
        Dim Requete_Timbres As OleDbCommand
        Dim LectureTable_Timbres As OleDbDataReader

        Dim NomFichierPhoto As String
        Dim sNomPays As String

        Dim NumHtml As Int32
        Dim sPays2 As String
        Dim sErreurLecture As String = ""

        iNbTimbres = 0
        sNomPays = sPays
        Using BddTimbres
            Try
                Dim bIsPays As Boolean

                ' A value found in Liste_Pays is treated as a country and only stamps outside any
                ' lot are read; any other value is matched against the Lot column instead.
                If Not Liste_Pays.Items.IndexOf(sPays) = -1 Then
                    If bEnCollection = False Then
                        Requete_Timbres = New OleDbCommand("SELECT Numero, Pays, NbTbrTotal, Lot FROM Timbres WHERE (Annee =" _
                                                           + CStr(sAnneeNumber) + ") and (Lot IS NULL) and (Pays=" _
                                                           + GetStringSQL(sPays) _
                                                           + ") ORDER BY Numero, Clef", BddTimbres)
                    Else
                        ' NbTbrTotal > 0 limits the list to stamps actually held when
                        ' bEnCollection is set.
                        Requete_Timbres = New OleDbCommand("SELECT Numero, Pays, NbTbrTotal, Lot FROM Timbres WHERE (NbTbrTotal > 0) and (Annee =" _
                                                           + CStr(sAnneeNumber) + ") and (Lot IS NULL) and (Pays=" _
                                                           + GetStringSQL(sPays) _
                                                           + ") ORDER BY Numero, Clef", BddTimbres)
                    End If
                Else
                    If bEnCollection = False Then
                        ' In the lot queries, columns 1 and 3 are swapped relative to the country
                        ' queries, so column 1 is the lot and column 3 the country; the read loop
                        ' relies on this order.
                        Requete_Timbres = New OleDbCommand("SELECT Numero, Lot, NbTbrTotal, Pays FROM Timbres where (Annee=" _
                                                           + CStr(sAnneeNumber) + ") and (Lot=" _
                                                           + GetStringSQL(sPays) _
                                                           + ") ORDER BY Numero, Clef", BddTimbres)
                    Else
                        Requete_Timbres = New OleDbCommand("SELECT Numero, Lot, NbTbrTotal, Pays FROM Timbres where (NbTbrTotal > 0) and (Annee=" _
                                                           + CStr(sAnneeNumber) + ") and (Lot=" _
                                                           + GetStringSQL(sPays) _
                                                           + ") ORDER BY Numero, Clef", BddTimbres)
                    End If
                End If

                LectureTable_Timbres = Requete_Timbres.ExecuteReader()

                bIsPays = Not Liste_Pays.Items.IndexOf(sPays) = -1

                While LectureTable_Timbres.Read()
                    MaxPays(0, iNbTimbres) = LectureTable_Timbres(0)
                    MaxPays(1, iNbTimbres) = LectureTable_Timbres(1)
                    MaxPays(2, iNbTimbres) = "13"
                    MaxPays(3, iNbTimbres) = "25"

                    ' Either way sPays ends up holding the stamp's country, which names the photo
                    ' and thumbnail folders; in lot mode sNomPays takes the lot name for the page
                    ' title.
                    If bIsPays Then
                        sPays = MaxPays(1, iNbTimbres)
                    Else
                        sPays = LectureTable_Timbres(3)
                        sNomPays = LectureTable_Timbres(1)
                    End If

                    NomFichierPhoto = MaxPays(0, iNbTimbres)
                    sPays2 = "N" & NomFichierPhoto & ".jpg"
                    ' Photos live at Photos\<country>\N<number>.jpg, so stamp 123 of country X
                    ' maps to Photos\X\N123.jpg; when absent, the shared MANQUANT.JPG is used and
                    ' sPays2 follows it so the thumbnail name matches.
                    NomFichierPhoto = "Photos\" & sPays & "\N" & NomFichierPhoto & ".jpg"
                    If Not File.Exists(Dossier_Appli & "\" & NomFichierPhoto) Then
                        sPays2 = "MANQUANT.JPG"
                        NomFichierPhoto = "Photos\MANQUANT.JPG"
                    End If

                    Dim sFichierPhoto As String = Dossier_Appli & "\" & NomFichierPhoto
                    Dim VigneteImageWidth As Integer
                    Dim VigneteImageHeight As Integer
                    ' Thumbnails are cached per country under Miniatures, mirroring the Photos
                    ' folder layout.
                    Dim NomCheminMiniature As String = Dossier_Appli & "\Miniatures\" & sPays
                    If Not Directory.Exists(NomCheminMiniature) Then Directory.CreateDirectory(NomCheminMiniature)

                    Dim ImageStream As New FileStream(sFichierPhoto, FileMode.Open, FileAccess.Read)
                    Dim sngRatioPhotoSize As Decimal
                    Dim sngRatio As Decimal
                    Dim sngRatioHauteur As Decimal
                    Try
                        ImportImage = Image.FromStream(ImageStream)
                        ' Only files over 65536 bytes get a thumbnail; smaller photos are
                        ' referenced directly. A thumbnail is created once and reused on later
                        ' runs.
                        If ImageStream.Length > 65536 Then
                            If Not File.Exists(NomCheminMiniature & "\" & sPays2) Then
                                'Créer et sauver la miniature (taille maxi/maxi)
                                Dim imgOriginale As System.Drawing.Image = ImportImage
                                ImportImage = RedimImage(imgOriginale, 320, 320)
                                ' RedimImage may return the same object, so the original is
                                ' disposed only when a new image came back.
                                If ImportImage IsNot imgOriginale Then imgOriginale.Dispose()
                                ImportImage.Save(NomCheminMiniature & "\" & sPays2, Imaging.ImageFormat.Jpeg)
                            End If
                            ' Here the page points to the cached thumbnail.
                            NomFichierPhoto = "Miniatures\" & sPays & "\" & sPays2
                        End If
                        VigneteImageWidth = ImportImage.Width
                        VigneteImageHeight = ImportImage.Height
                        ImportImage.Dispose()

                    Catch exc As Exception
                        ' On any image failure a fixed 308 by 201 size and the missing-photo image
                        ' are used so the layout can continue.
                        VigneteImageWidth = 308
                        VigneteImageHeight = 201
                        NomFichierPhoto = "Photos\MANQUANT.JPG"
                        MsgBox("Une erreur d'accès aux images des timbres est intervenue lors de leur affichage par Année dans Catalogues-Collection ou l'Album Virtuel." + vbCrLf + vbCrLf + _
                               "Quittez puis relancez BELTEBEX-Collector après confirmation.", MsgBoxStyle.Information, _
                               "Erreur d'accès aux images")
                    End Try

                    ImageStream.Close()

                    ' Three cases: wide images (ratio at least 1.38) get width 155, tall ones
                    ' (below 0.8) get height 155, the rest get height 95. For example 620x400
                    ' gives ratio 1.55 and 155x100; 400x400 gives 95x95; 200x500 gives ratio 0.4
                    ' and 62x155.
                    sngRatioPhotoSize = VigneteImageWidth / VigneteImageHeight
                    sngRatio = 155 / VigneteImageWidth
                    sngRatioHauteur = 95 / VigneteImageHeight
                    If sngRatioPhotoSize >= 1.38 Then
                        VigneteImageWidth = VigneteImageWidth * sngRatio
                        VigneteImageHeight = VigneteImageHeight * sngRatio
                    Else
                        If sngRatioPhotoSize < 0.8 Then
                            sngRatioHauteur = 155 / VigneteImageHeight
                            VigneteImageWidth = VigneteImageWidth * sngRatioHauteur
                            VigneteImageHeight = VigneteImageHeight * sngRatioHauteur
                        Else
                            VigneteImageWidth = VigneteImageWidth * sngRatioHauteur
                            VigneteImageHeight = VigneteImageHeight * sngRatioHauteur
                        End If
                    End If

                    MaxPays(4, iNbTimbres) = CStr(VigneteImageWidth)
                    MaxPays(5, iNbTimbres) = CStr(VigneteImageHeight)
                    MaxPays(6, iNbTimbres) = NomFichierPhoto
                    MaxPays(7, iNbTimbres) = LectureTable_Timbres(2).ToString 'NbTbrTotal
                    iNbTimbres += 1
                    ' Growing after each stamp always leaves one empty column past the last stamp,
                    ' which the layout pass reads once all stamps are placed.
                    ReDim Preserve MaxPays(7, iNbTimbres)

                    If iNbTimbres > 25 Then Label_ExportMC.Visible = True
                    ' Beyond 25 stamps, every third one updates the progress label and lets
                    ' pending events run, which is what allows the Escape key to set
                    ' CancelPressed.
                    If iNbTimbres Mod 3 = 1 And iNbTimbres > 25 Then
                        Application.DoEvents()
                        Label_ExportMC.Text = vbCrLf & _
                            "Classeur à bandes de l'année " + sAnneeNumber.ToString + vbCrLf & _
                            "Création de la miniature N" + (MaxPays(0, iNbTimbres - 1).ToString + ".jpg" + vbCrLf + _
                            "(Touche « Échap » pour arrêter)")
                        If CancelPressed = True Then
                            CancelPressed = False

                            Dim Retour1 As Object = MsgBox("Interrompre l'affichage des données en cours ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Afficher la liste des timbres par année")

                            ' Leaving the loop keeps the stamps read so far, so a partial page is
                            ' still produced.
                            If Retour1 = vbYes Then
                                Exit While
                            End If
                        End If
                    End If
                End While

                LectureTable_Timbres.Close()

            Catch exc As Exception
                ' The message is kept and shown after the Using block; the function then returns
                ' an empty string.
                sErreurLecture = exc.Message
                BddTimbres.Close()
            End Try

            ' Leaving the Using block disposes the connection it started with, so the field is
            ' pointed at a new open connection to the same Timbres.mdb for later queries.
            BddTimbres = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()
        End Using

        Label_ExportMC.Visible = False
        If sErreurLecture <> "" Then
            MsgBox("Une erreur est intervenue lors de la lecture des timbres de l'année " & sAnneeNumber.ToString & "." & vbCrLf & sErreurLecture, MsgBoxStyle.Exclamation, "Afficher la liste des timbres par année")
            Return ""
        End If

        NumHtml = iNbTimbres
        Dim sNomFichierHtml
        sNomFichierHtml = Dossier_Appli & "\Timbre.html"
        ' The file is overwritten on each call. Image paths stored in MaxPays are relative to
        ' Dossier_Appli, where this file is written.
        Dim sFichierHtml As New StreamWriter(sNomFichierHtml, False, Encoding.UTF8)

        Dim sPhotoFond
        sPhotoFond = Dossier_Appli & "\Photos\WHITE.JPG"

        Dim sChaine
        sChaine = ""

        sFichierHtml.WriteLine("<head><meta charset='utf-8'><HTML>")

        sChaine += "<body bgcolor=black>" 'Pour éviter les bords blancs sur smartphone

        If ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or _
        ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then
            sNomPays = ListBox_PaysAlbum.SelectedItem
        End If
        ' The title reads for example FRANCE - 1960 - 42 timbres, with the singular form for one
        ' stamp and Aucun timbre for none.
        sNomPays = sNomPays.ToUpper + " - " + sAnneeNumber.ToString
        ' Nombre de timbres répertoriés
        If NumHtml > 1 Then
            sNomPays += " - " + NumHtml.ToString + " timbres"
        Else
            If NumHtml = 0 Then
                sNomPays += " - Aucun timbre"
            Else
                sNomPays += " - " + NumHtml.ToString + " timbre"
            End If
        End If

        If bEnCollection And ListBox_PaysAlbum.SelectedItem <> "MANCOLISTE" And ListBox_PaysAlbum.SelectedItem <> "DISPOLISTE" Then sNomPays += " en Collection"

        Dim sMarginImg As String

        sMarginImg = " style='filter: alpha(opacity=75);' "

        ' Page count is the ceiling of stamps over 40: 42 stamps give Fix(1.05) = 1 plus one for
        ' the remainder, so 2 pages.
        Dim NbPages = Fix(NumHtml / 40)
        Dim NbPages2 = NumHtml / 40 - Int(NumHtml / 40)
        If NbPages2 <> 0 Then NbPages += 1

        Dim htm_timbres As Integer = 0
        Dim intColonneVigneteHeight = 50
        Dim intMarge = 125
        Dim intLigneTitreHeight = 160
        Dim intBordure = 0
        Dim intImage = 1
        Dim intVignette = 0
        Dim intTitre = 0
        ' Each page is shifted down by this many pixels, so page n starts at n times 1122.
        Dim intLargeurPage = 1122 'Largeur A4 Landscape max

        If NbPages > 0 Then
            For intTitre = 0 To NbPages - 1

                ' Every page repeats the title with its page number, positioned at the top of that
                ' page.
                sChaine += "<div id=""image"" style=""position:absolute; left:" + CStr(15) + "px; top:" + CStr(10 + intTitre * intLargeurPage) + "px; z-index:1; Width= 720 px; """ + ">" + _
                   "<left><table><tr>" + _
                   "<td background=Photos/BLACK.JPG><font face=" + Chr(34) + "" + sPoliceTextes + _
                   Chr(34) + "STYLE=" + Chr(34) + "font-size:" + CStr(20) + "px" + Chr(34) + " color=white><b>" + _
                   sNomPays + " - </b></font><font face=" + Chr(34) + sPoliceTextes + Chr(34) + _
                   "STYLE=" + Chr(34) + "font-size:" + CStr(16) + "px" + Chr(34) + " color=white> (Page " + CStr(intTitre + 1) + "/" + CStr(NbPages) + ")</font></tr></table></left></div>"

                ' Eight strips of five stamps make the forty stamps of a page; the inner loop
                ' simply skips slots once all stamps are placed.
                For intImage = 1 To 8
                    For intVignette = 0 To 4

                        Dim sFiligranePhotoHtml As String = "alpha(opacity=100)"
                        ' Stamps with zero copies are faded only when bCadre is set. The empty
                        ' spare column gives 0 here once htm_timbres reaches NumHtml, without
                        ' effect since that slot is skipped.
                        If CInt(MaxPays(7, htm_timbres)) = 0 And bCadre Then sFiligranePhotoHtml = "alpha(opacity=75)"

                        ' The top is chosen so the stamp bottom sits at 205 plus 125 per row, 5 px
                        ' above the bottom of its 50 px strip; a 100 px high stamp on row 1 of
                        ' page 0 starts at 105. Row r stamps get z-index 10r minus 9, below their
                        ' strip at 10r but above the strip of the row before.
                        If htm_timbres < NumHtml Then
                            ' Les images sont intégrées au code Html par la fonction .innerHTML
                            ' ou .innerText ne pouvant pas charger de fichier.

                            sChaine +=
                                "<div id=""image"" style=""position:absolute; left:" + CStr(8 + intBordure) + "px; top:" + CStr(intLigneTitreHeight + intColonneVigneteHeight - 5 + (intImage - 1) * intMarge - MaxPays(5, htm_timbres) + intTitre * intLargeurPage) + "px; z-index:" + CStr(1 + ((intImage - 1) * 10)) + ";" + """>"
                            sChaine += "<img src=" + Chr(34) + "" + CStr(MaxPays(6, htm_timbres)) + Chr(34)
                            sChaine += " width=" + CStr(MaxPays(4, htm_timbres))
                            sChaine += " height=" + CStr(MaxPays(5, htm_timbres)) + " border=0"
                            If bEnNoirEtBlanc Then
                                sChaine += " style=""filter: gray " + sFiligranePhotoHtml + """"
                            Else
                                sChaine += " style=""filter: " + sFiligranePhotoHtml + """"
                            End If
                            sChaine += ">" + "</div>"

                            ' The label sits at the strip top, 20 px right of the stamp's left
                            ' edge, with a z-index high enough to stay above images and strips.
                            If bNumerotation = True Then
                                sChaine += "<div id=""texte"" style=""position:absolute; "
                                sChaine += "z-index:1000;"
                                sChaine += "left:" + CStr(intBordure + 20) + "px; "
                                sChaine += "top:" + CStr(intLigneTitreHeight + intColonneVigneteHeight - 50 + (intImage - 1) * intMarge + intTitre * intLargeurPage) + "px; "">"
                                sChaine += "<b><font face=" + Chr(34) + "" + sPoliceTextes + Chr(34) + " style=" + Chr(34) + "position:absolute; "
                                sChaine += "font-size:" + CStr(11) + "px"" color=black>"
                                sChaine += MaxPays(0, htm_timbres) + " x" + MaxPays(7, htm_timbres)
                                sChaine += "</font></b></div>"
                            End If

                            ' Stamps are packed left to right using each one's scaled width,
                            ' starting at 8 px on each strip.
                            intBordure = intBordure + MaxPays(4, htm_timbres)
                            htm_timbres = htm_timbres + 1
                        End If
                    Next
                    intBordure = 0
                Next

                For intImage = 1 To 8
                    ' Strips are 785 by 50 px at 125 px intervals, drawn at 75 percent opacity
                    ' using the legacy Internet Explorer filter syntax, so the lower part of each
                    ' stamp shows through them.
                    sChaine += "<div id=""image"" style=""position:absolute; left:" + CStr(5) + "px; top:" + CStr(intLigneTitreHeight + (intMarge * (intImage - 1)) + intTitre * intLargeurPage) + "px; z-index:" + CStr((intImage) * 10) + ";" + """>"
                    sChaine += "<img src=" + Chr(34) + "" + sPhotoFond + Chr(34)
                    sChaine += " width=" + CStr(785)
                    sChaine += " height=" + CStr(intColonneVigneteHeight)
                    ' Importer et ouvrir le fichier JPG de fonds n'affiche pas la nouvelle page
                    ' (fond gris foncé en tête de section sur Internet Explorer et Chrome Browser)
                    sChaine += sMarginImg + ">"
                    sChaine += "</div>"
                Next

            Next intTitre

        Else

            ' With no stamps a single page is written: the title without a page count and eight
            ' empty strips, with intTitre still 0.
            sChaine += "<div id=""image"" style=""position:absolute; left:" + CStr(15) + "px; top:" + CStr(10 + intTitre * intLargeurPage) + "px; z-index:1; Width= 720 px; """ + ">" + _
               "<left><table><tr>" + _
               "<td background=Photos/BLACK.JPG><font face=" + Chr(34) + "" + sPoliceTextes + Chr(34) + "STYLE=" + Chr(34) + "font-size:" + CStr(20) + "px" + Chr(34) + " color=white><b>" + sNomPays + "</b></font></tr></table></left></div>"

            For intImage = 1 To 8
                sChaine += "<div id=""image"" style=""position:absolute; left:" + CStr(5) + "px; top:" + CStr(intLigneTitreHeight + (intMarge * (intImage - 1)) + intTitre * intLargeurPage) + "px; z-index:" + CStr((intImage) * 10) + ";" + """>"
                sChaine += "<img src=" + Chr(34) + sPhotoFond + Chr(34)
                sChaine += " width=" + CStr(785)
                sChaine += " height=" + CStr(intColonneVigneteHeight)
                ' Importer et ouvrir le fichier JPG de fonds n'affiche pas la nouvelle page
                ' (fond gris foncé en tête de section sur Internet Explorer et Chrome Browser)
                sChaine += sMarginImg + ">"
                sChaine += "</div>"
            Next

        End If

        sFichierHtml.WriteLine(sChaine)
        sFichierHtml.WriteLine("</HTML></head>")

        sFichierHtml.Flush()
        sFichierHtml.Close()

        ' The caller gets the full path of Timbre.html, or an empty string on the early exits
        ' above.
        Return sNomFichierHtml

    End Function

#End Region

End Class
