' Builds an HTML album page for one year of stamps, for either a country or a named lot, and
' writes it to Annee.html in the application folder. GenerateHtmlPhotos first queries the Timbres
' table through the shared BddTimbres connection. It copies each row into the string grid Donnees,
' applying defaults and truncations, and gives each stamp a vertical slot, six to a page. It then
' writes a head with an optional zoom tooltip script, a positioned title banner every six stamps,
' and one block per stamp produced by GenerateHtmlTimbreAnnee. The connection is replaced by a
' freshly opened one before the file is written, and the method returns the file path, or an empty
' string on early exit or failure.
Imports System.IO
Imports System.io.StreamReader
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Drawing.Bitmap
Imports System
Imports System.Math
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core

Partial Public Class Collector
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the path of the written file as an Object, or an empty string when Start is zero or
    ''' when writing throws. The flags are passed through to GenerateHtmlTimbreAnnee, and dCoeff1
    ''' also scales the banner position and font sizes.
    ''' </summary>
    Public Function GenerateHtmlPhotos(sAnneeNumber As Integer, sPays As String, bNumerotation As Boolean, bEncadrement As Boolean, bFondNoir As Boolean, bPhotos As Boolean, dCoeff1 As Double, bClassés As Boolean, bZoom As Boolean, bEnCollection As Boolean, bEnNoirEtBlanc As Boolean) As Object
        Dim Cmd As OleDbCommand
        Dim Reader As OleDbDataReader
        ' Holds one row per stamp, 1001 rows by 21 columns: 0 Numero, 1 Annee, 2 Pays, 3 and 4
        ' left and top position, 5 and 6 width and height, 7 NbTbrTotal, 8 Description, 9
        ' ValeurCouleur, 11 to 13 CoteNeuf, CoteOblitere and Observation, 14 Utilisateur2, 15
        ' Page, 16 Impression, 17 Dentelure, 18 NbOblitere, 19 Valeur, 20 Clef. Column 10 is left
        ' empty.
        Dim Donnees(1000, 20) As String
        Dim NbTimbres As Integer = 0
        If Len(sAnneeNumber) = 0 Then
            Return ""
        ElseIf Start = 0 Then
            Return ""
        Else
            Dim i As Integer
            Dim NomFichier As String
            ' Using captures the connection object held at this point, and End Using disposes that
            ' object. BddTimbres itself is reassigned below to a new open connection that outlives
            ' this block.
            Using BddTimbres
                Try
                    ' A name found in Liste_Pays is treated as a country, and only stamps without
                    ' a lot are taken; any other name is matched against the Lot column. All four
                    ' queries select the same columns in the same order, which the index-based
                    ' reads below rely on.
                    If Not Liste_Pays.Items.IndexOf(sPays) = -1 Then
                        ' Without bEnCollection every catalogued stamp of the year is listed; with
                        ' it, only rows whose NbTbrTotal is above zero.
                        If Not bEnCollection Then
                            Cmd = New OleDbCommand(("Select Numero, Annee, Pays, Numero2, Numero3, Page, NbTbrTotal, Description, ValeurCouleur, Clef, CoteNeuf, CoteOblitere, Observation, Utilisateur2, Impression, Dentelure, NbOblitere, Valeur FROM Timbres WHERE (Annee =" & sAnneeNumber & ") And (Lot Is NULL) And (Pays=") + GetStringSQL(sPays) + ") ORDER BY Numero, Clef", BddTimbres)
                        Else
                            Cmd = New OleDbCommand(("Select Numero, Annee, Pays, Numero2, Numero3, Page, NbTbrTotal, Description, ValeurCouleur, Clef, CoteNeuf, CoteOblitere, Observation, Utilisateur2, Impression, Dentelure, NbOblitere, Valeur FROM Timbres WHERE (NbTbrTotal > 0) And (Annee =" & sAnneeNumber & ") And (Lot Is NULL) And (Pays=") + GetStringSQL(sPays) + ") ORDER BY Numero, Clef", BddTimbres)
                        End If
                    Else
                        If Not bEnCollection Then
                            Cmd = New OleDbCommand(("Select Numero, Annee, Pays, Numero2, Numero3, Page, NbTbrTotal, Description, ValeurCouleur, Clef, CoteNeuf, CoteOblitere, Observation, Utilisateur2, Impression, Dentelure, NbOblitere, Valeur FROM Timbres where Annee=" & sAnneeNumber & " And Lot=") + GetStringSQL(sPays) + " ORDER BY Numero, Clef", BddTimbres)
                        Else
                            Cmd = New OleDbCommand(("Select Numero, Annee, Pays, Numero2, Numero3, Page, NbTbrTotal, Description, ValeurCouleur, Clef, CoteNeuf, CoteOblitere, Observation, Utilisateur2, Impression, Dentelure, NbOblitere, Valeur FROM Timbres where (NbTbrTotal > 0) And (Annee=" & sAnneeNumber & ") And (Lot=") + GetStringSQL(sPays) + ") ORDER BY Numero, Clef", BddTimbres)
                        End If
                    End If
                    Reader = Cmd.ExecuteReader()
                    Dim iLigne, iColonne, MargeGauche, MargeHaut, Ecart As Integer
                    Dim Numero2, Numero3, PosCroix As Object
                    While Reader.Read()
                        ' A row is kept only when its Annee converts to the requested year, so the
                        ' query's year filter is checked again here.
                        If CDbl(CStr(Reader(1))) = sAnneeNumber Then
                            Donnees(NbTimbres, 0) = CStr(Reader(0))
                            Donnees(NbTimbres, 1) = CStr(Reader(1))
                            Donnees(NbTimbres, 2) = CStr(Reader(2))
                            Donnees(NbTimbres, 9) = ""
                            If Not IsDBNull(Reader(8)) Then
                                ' Line breaks are removed so the colour text stays on one line.
                                ' Above 64 characters it is cut to 64 plus an ellipsis, so 70
                                ' characters become 67.
                                Donnees(NbTimbres, 9) = CStr(Reader(8)).Replace(vbCrLf, "")
                                If Donnees(NbTimbres, 9).ToString().Length > 64 Then Donnees(NbTimbres, 9) = Mid(Donnees(NbTimbres, 9), 1, 64) & "..."
                            End If
                            ' Counts default to "0" when null so the later CInt calls receive a
                            ' number.
                            Donnees(NbTimbres, 7) = "0"
                            If Not IsDBNull(Reader(6)) Then Donnees(NbTimbres, 7) = CStr(Reader(6))
                            Donnees(NbTimbres, 18) = "0"
                            If Not IsDBNull(Reader(16)) Then Donnees(NbTimbres, 18) = CStr(Reader(16))
                            Donnees(NbTimbres, 19) = "0"
                            If Not IsDBNull(Reader(17)) Then Donnees(NbTimbres, 19) = CStr(Reader(17))
                            Donnees(NbTimbres, 8) = ""
                            If Not IsDBNull(Reader(7)) Then
                                Donnees(NbTimbres, 8) = CStr(Reader(7))
                                ' Only texts over 180 characters are cut, and then to 135 plus an
                                ' ellipsis: a 150-character description stays whole, while a
                                ' 200-character one becomes 138.
                                If Donnees(NbTimbres, 8).ToString().Length > 180 Then Donnees(NbTimbres, 8) = Mid(Donnees(NbTimbres, 8), 1, 135) & "..."
                            End If
                            Donnees(NbTimbres, 11) = ""
                            If Not IsDBNull(Reader(10)) Then Donnees(NbTimbres, 11) = CStr(Reader(10))
                            Donnees(NbTimbres, 12) = ""
                            If Not IsDBNull(Reader(11)) Then Donnees(NbTimbres, 12) = CStr(Reader(11))
                            Donnees(NbTimbres, 13) = ""
                            If Not IsDBNull(Reader(12)) Then
                                Donnees(NbTimbres, 13) = CStr(Reader(12))
                                ' Follows the same rule as the description but cuts to 116, so a
                                ' 190-character observation becomes 119 characters.
                                If Donnees(NbTimbres, 13).ToString().Length > 180 Then Donnees(NbTimbres, 13) = Mid(Donnees(NbTimbres, 13), 1, 116) & "..."
                            End If
                            Donnees(NbTimbres, 14) = ""
                            If Not IsDBNull(Reader(13)) Then
                                Donnees(NbTimbres, 14) = CStr(Reader(13))
                            Else
                                ' A missing Utilisateur2, Page, Impression or Dentelure shows as
                                ' "A définir".
                                Donnees(NbTimbres, 14) = "A définir"
                            End If
                            Donnees(NbTimbres, 15) = ""
                            If Not IsDBNull(Reader(5)) Then
                                Donnees(NbTimbres, 15) = CStr(Reader(5))
                            Else
                                Donnees(NbTimbres, 15) = "A définir"
                            End If
                            Donnees(NbTimbres, 16) = ""
                            If Not IsDBNull(Reader(14)) Then
                                Donnees(NbTimbres, 16) = CStr(Reader(14))
                            Else
                                Donnees(NbTimbres, 16) = "A définir"
                            End If
                            Donnees(NbTimbres, 17) = ""
                            If Not IsDBNull(Reader(15)) Then
                                Donnees(NbTimbres, 17) = CStr(Reader(15))
                            Else
                                Donnees(NbTimbres, 17) = "A définir"
                            End If
                            Numero2 = ""
                            Numero3 = ""
                            If Not IsDBNull(Reader(3)) Then Numero2 = CStr(Reader(3))
                            If Not IsDBNull(Reader(4)) Then Numero3 = CStr(Reader(4))
                            Donnees(NbTimbres, 5) = "0"
                            Donnees(NbTimbres, 6) = "0"
                            ' Numero3 holds the picture size as "WxH" with a lowercase x only,
                            ' because the compare is binary. "40x30" gives width 40 and height 30;
                            ' no x, or a zero part, falls back to 45 by 31.
                            PosCroix = InStr(1, CStr(Numero3), "x", CompareMethod.Binary)
                            If PosCroix > 0 Then
                                Donnees(NbTimbres, 5) = Mid(CStr(Numero3), 1, PosCroix - 1)
                                Donnees(NbTimbres, 6) = Mid(CStr(Numero3), PosCroix + 1, 20)
                            End If
                            If Donnees(NbTimbres, 5) = "0" Then Donnees(NbTimbres, 5) = "45"
                            If Donnees(NbTimbres, 6) = "0" Then Donnees(NbTimbres, 6) = "31"
                            Donnees(NbTimbres, 20) = CStr(Reader(9))
                            NbTimbres = NbTimbres + 1
                            ' The count stops at 999: once it is reached, each further row
                            ' overwrites slot 999 instead of running past the grid.
                            If NbTimbres > 999 Then NbTimbres = NbTimbres - 1
                        End If
                    End While
                    iLigne = 0
                    iColonne = 1
                    MargeGauche = 15
                    MargeHaut = 15
                    Ecart = 45
                    iColonne = 1
                    ' Every stamp gets the same left position of 12 and its own top: 15, plus 45
                    ' per stamp, plus 25.35 per completed group of six. Stamp 7 lands at 15 + 315
                    ' + 25.35 = 355.35, so a group of six spans 295.35, the same step the page
                    ' banner uses. The loop also fills slot NbTimbres, one past the last stamp,
                    ' which the grid has room for.
                    For iLigne = 0 To NbTimbres
                        Donnees(iLigne, 3) = "12"
                        ' The Double is stored as text, so CInt later rounds it; "355.35" becomes
                        ' 355.
                        Donnees(iLigne, 4) = MargeHaut + iLigne * Ecart + Math.Truncate(iLigne / 6) * 25.35
                    Next
                    Reader.Close()
                Catch ex As Exception
                    ' On a read error the connection is closed, and the method still goes on to
                    ' open a new connection and write the file.
                    BddTimbres.Close()
                End Try
                ' A new connection to Timbres.mdb in the data directory replaces the one disposed
                ' at End Using, leaving BddTimbres open for other code.
                BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
                BddTimbres.Open()
            End Using
            NomFichier = Dossier_Appli & "\Annee.html"
            Dim Writer As StreamWriter = Nothing
            Try
                ' Passing False overwrites any earlier Annee.html rather than appending to it.
                Writer = New StreamWriter(NomFichier, False, System.Text.Encoding.UTF8)
                Dim sHtml As String = ""
                Writer.WriteLine("<HTML>")
                Dim iGauche As Integer = 13
                Dim iHaut As Integer = 10
                ' The head is only collected here; it reaches the file together with the first
                ' page banner.
                sHtml &= "<head><meta charset='utf-8'>" & vbCrLf
                ' With bZoom, a script is embedded that keeps a hidden, absolutely positioned
                ' tipDiv. doTooltip fills it with a table holding an image at the given width and
                ' height plus a caption. The tip follows the mouse while shown, moves to the left
                ' or up when it would leave the window, and is hidden 100 ms after hideTip.
                If bZoom Then
                    sHtml &= "<script type=""text/javascript"">" & vbCrLf
                    sHtml &= "var dom = (document.getElementById) ? true : false;" & vbCrLf
                    sHtml &= "var ns5 = (!document.all && dom || window.opera) ? true: false;" & vbCrLf
                    sHtml &= "var ie5 = ((navigator.userAgent.indexOf(""MSIE"")>-1) && dom) ? true : false;" & vbCrLf
                    sHtml &= "var ie4 = (document.all && !dom) ? true : false;" & vbCrLf
                    sHtml &= "var nodyn = (!ns5 && !ie4 && !ie5 && !dom) ? true : false;" & vbCrLf
                    sHtml &= "var origWidth, origHeight;" & vbCrLf
                    sHtml &= "if (nodyn) { event = ""nope"" }" & vbCrLf
                    sHtml &= "var tipFollowMouse= true,tipWidth= 10, offX= 10, offY= 10;" & vbCrLf
                    sHtml &= "var tipFontFamily= ""Verdana, arial, helvetica, sans-serif"";" & vbCrLf
                    sHtml &= "var tipFontSize= ""8pt"",tipFontColor= ""#000000"", tipBgColor= ""#FFFFFF"";" & vbCrLf
                    sHtml &= "var tipBorderColor= ""#000080"",tipBorderWidth= 2,tipBorderStyle= ""ridge"",tipPadding= 1;" & vbCrLf
                    sHtml &= "var startStr = '<table width="" ' + tipWidth + '""><tr><td align=""center"" width=""100%""><img src="" ';" & vbCrLf
                    sHtml &= "var tooltip, tipcss;" & vbCrLf
                    sHtml &= "function initTip() {" & vbCrLf
                    sHtml &= "if (nodyn) return;" & vbCrLf
                    sHtml &= "tooltip = (ie4)? document.all['tipDiv']: (ie5||ns5)? document.getElementById('tipDiv'): null; tipcss = tooltip.style;" & vbCrLf
                    sHtml &= "if (ie4||ie5||ns5) {" & vbCrLf
                    sHtml &= "tipcss.width = tipWidth+""px"";tipcss.fontFamily = tipFontFamily;tipcss.fontSize = tipFontSize;" & vbCrLf
                    sHtml &= "tipcss.color = tipFontColor; tipcss.backgroundColor = tipBgColor; tipcss.borderColor = tipBorderColor;" & vbCrLf
                    sHtml &= "tipcss.borderWidth = tipBorderWidth+""px""; tipcss.padding = tipPadding+""px""; tipcss.borderStyle = tipBorderStyle;}" & vbCrLf
                    sHtml &= "if (tooltip&&tipFollowMouse) {document.onmousemove = trackMouse;}}" & vbCrLf
                    sHtml &= "window.onload = initTip;" & vbCrLf
                    sHtml &= "var t1,t2, tipOn = false;" & vbCrLf
                    sHtml &= "function doTooltip(evt, img, sText, Largeur, Hauteur) {" & vbCrLf
                    sHtml &= "var midStr = '"" border=""0"" width= ' + Largeur + ' Height=  ' + Hauteur + ' ></td></tr><tr><td valign=""top"">', endStr = '</td></tr></table>';" & vbCrLf
                    sHtml &= "if (!tooltip) return; if (t1) clearTimeout(t1);" & vbTab & "if (t2) clearTimeout(t2);" & vbCrLf
                    sHtml &= "tipOn = true; var curBgColor = tipBgColor; curFontColor = tipFontColor;" & vbCrLf
                    sHtml &= "if (ie4||ie5||ns5) {" & vbCrLf
                    sHtml &= "var tip = startStr + img + midStr + '<span style=""font-family:' + tipFontFamily + '; font-size:' + tipFontSize + '; color:' + curFontColor + ';"">' + sText + '</span>' + endStr;" & vbCrLf
                    sHtml &= "tipcss.backgroundColor = curBgColor; tooltip.innerHTML = tip;}" & vbCrLf
                    sHtml &= "if (!tipFollowMouse) positionTip(evt);" & vbCrLf
                    sHtml &= "else t1=setTimeout(""tipcss.visibility='visible'"",100);}" & vbCrLf
                    sHtml &= "var mouseX, mouseY;" & vbCrLf
                    sHtml &= "function trackMouse(evt) {" & vbCrLf
                    sHtml &= "standardbody=(document.compatMode==""CSS1Compat"")? document.documentElement : document.body" & vbCrLf
                    sHtml &= "mouseX = (ns5)? evt.pageX: window.event.clientX + standardbody.scrollLeft;" & vbCrLf
                    sHtml &= "mouseY = (ns5)? evt.pageY: window.event.clientY + standardbody.scrollTop;" & vbCrLf
                    sHtml &= "if (tipOn) positionTip(evt);}" & vbCrLf
                    sHtml &= "function positionTip(evt) {" & vbCrLf
                    sHtml &= "if (!tipFollowMouse) {" & vbCrLf
                    sHtml &= "mouseX = (ns5)? evt.pageX: window.event.clientX + standardbody.scrollLeft;" & vbCrLf
                    sHtml &= "mouseY = (ns5)? evt.pageY: window.event.clientY + standardbody.scrollTop;}" & vbCrLf
                    sHtml &= "var tpWd = (ie4||ie5)? tooltip.clientWidth: tooltip.offsetWidth;" & vbCrLf
                    sHtml &= "var tpHt = (ie4||ie5)? tooltip.clientHeight: tooltip.offsetHeight;" & vbCrLf
                    sHtml &= "var winWd = (ns5)? window.innerWidth-20+window.pageXOffset: standardbody.clientWidth+standardbody.scrollLeft;" & vbCrLf
                    sHtml &= "var winHt = (ns5)? window.innerHeight-20+window.pageYOffset: standardbody.clientHeight+standardbody.scrollTop;" & vbCrLf
                    sHtml &= "if ((mouseX+offX+tpWd)>winWd) tipcss.left = mouseX-(tpWd+offX)+""px"";" & vbCrLf
                    sHtml &= "else tipcss.left = mouseX+offX+""px"";" & vbCrLf
                    sHtml &= "if ((mouseY+offY+tpHt)>winHt) tipcss.top = winHt-(tpHt+offY)+""px"";" & vbCrLf
                    sHtml &= "else tipcss.top = mouseY+offY+""px"";" & vbCrLf
                    sHtml &= "if (!tipFollowMouse) t1=setTimeout(""tipcss.visibility='visible'"",100);}" & vbCrLf
                    sHtml &= "function hideTip() {" & vbCrLf
                    sHtml &= "if (!tooltip) return; t2=setTimeout(""tipcss.visibility='hidden'"",100); tipOn = false;}" & vbCrLf
                    ' The tip container is written by document.write while the page loads, so it
                    ' already exists when initTip runs on window.onload.
                    sHtml &= "document.write('<div id=""tipDiv"" style=""position:absolute; visibility:hidden; z-index:10000""></div>')" & vbCrLf
                    sHtml &= "</script>" & vbCrLf
                End If
                sHtml &= "<head><meta charset='utf-8'>" & vbCrLf
                sHtml &= "<HTML><body bgcolor=white>"
                ' The page count is NbTimbres divided by 6, rounded up: 13 stamps give 2 with a
                ' remainder, so 3 pages, while 12 give exactly 2.
                Dim NbPages As Object = Math.Truncate(NbTimbres / 6)
                Dim Reste As Object = NbTimbres / 6 - Int(NbTimbres / 6)
                If Reste <> 0 Then NbPages = NbPages + 1
                ' The progress label is only used for more than 25 stamps.
                If NbTimbres > 25 Then Label_ExportMC.Visible = True
                ' The title is the upper-cased name, the year and the count, worded in singular or
                ' plural. " en Collection" is added only with bEnCollection and outside the
                ' MANCOLISTE and DISPOLISTE album selections.
                If NbTimbres <> 0 Then
                    If NbTimbres = 1 Then
                        sPays = sPays.ToUpper() & " - " & sAnneeNumber.ToString() & " - " & NbTimbres.ToString() & " timbre"
                        If bEnCollection And ListBox_PaysAlbum.SelectedItem <> "MANCOLISTE" And ListBox_PaysAlbum.SelectedItem <> "DISPOLISTE" Then sPays &= " en Collection"
                    Else
                        sPays = sPays.ToUpper() & " - " & sAnneeNumber.ToString() & " - " & NbTimbres.ToString() & " timbres"
                        If bEnCollection And ListBox_PaysAlbum.SelectedItem <> "MANCOLISTE" And ListBox_PaysAlbum.SelectedItem <> "DISPOLISTE" Then sPays &= " en Collection"
                    End If
                Else
                    sPays = sPays.ToUpper() & " - " & sAnneeNumber.ToString() & " - Aucun timbre en Collection"
                End If
                Dim NumPage As Integer = 0
                ' With zero stamps this loop does not run, so neither the head nor any banner is
                ' written, and the file holds only the two HTML tags.
                For i = 0 To NbTimbres - 1
                    Dim PosGauche, PosHaut, Largeur, Hauteur As Object
                    ' On every third stamp, DoEvents lets the form refresh the label and record
                    ' Escape through CancelPressed. The flag is reset before the question is
                    ' asked; answering Yes leaves the loop, and the closing tag is still written.
                    If i Mod 3 = 1 And NbTimbres > 25 Then
                        Application.DoEvents()
                        Label_ExportMC.Text = vbCrLf & "Les timbres de l'année " & sAnneeNumber.ToString() & vbCrLf & "Création de la miniature N" & Donnees(i, 0).ToString() & ".jpg" & vbCrLf & "(Touche « Échap » pour arrêter)"
                        If CancelPressed Then
                            CancelPressed = False
                            Dim Reponse As Object = MsgBox("Interrompre l'affichage des données en cours ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Afficher la liste des timbres par année")
                            If Reponse = MsgBoxResult.Yes Then
                                Exit For
                            End If
                        End If
                    End If
                    ' Every sixth stamp starts a page with a banner positioned from iGauche, iHaut
                    ' and the 295.35 page step, all scaled by dCoeff1. With dCoeff1 = 2 and
                    ' NumPage = 1, left is CInt(26 - 18) = 8 and top is CInt(610.7) - 12 = 599;
                    ' the title font is 10 px and the page note 8 px.
                    If i Mod 6 = 0 Then
                        sHtml = sHtml + (("<div id=""image"" style=""position:absolute; left:" & CInt(iGauche * dCoeff1 - 18) & "px; top:" & (CInt((iHaut + 295.35 * NumPage) * dCoeff1) - CInt(6 * dCoeff1)) & "px; z-index:1; Width= 720 px; ""><left><table><tr><td bgcolor='white' style=""padding-left: 10px; padding-right: 10px""><font face=""") + sPoliceTextes + Chr(34) + "STYLE=" + Chr(34) + "font-size:" + CStr(CInt(5 * dCoeff1)) + "px" + Chr(34) + " color=black><b>" + sPays)
                        If NbPages <> 0 Then
                            sHtml = sHtml + (" - </b></font><font face=""" + sPoliceTextes + Chr(34) + "STYLE=" + Chr(34))
                            sHtml = sHtml & "font-size:" & CInt(4 * dCoeff1) & "px""> (Page " & (NumPage + 1) & " /" & CStr(NbPages) & ")</font>"
                        Else
                            sHtml &= "</b></font>"
                        End If
                        sHtml &= "</tr></table></left></div>"
                        NumPage = NumPage + 1
                        ' At each banner the buffer is written and cleared; on the first page it
                        ' also carries the head.
                        Writer.WriteLine(sHtml)
                        sHtml = ""
                    End If
                    Largeur = Donnees(i, 5)
                    Hauteur = Donnees(i, 6)
                    PosGauche = Donnees(i, 3)
                    PosHaut = Donnees(i, 4)
                    ' Only stamps with a positive left position and width are rendered. A size
                    ' part that is not numeric makes CDbl throw, which ends the export through the
                    ' catch with an empty result.
                    If CDbl(PosGauche) > 0 And CDbl(Largeur) > 0 Then
                        ' The stamp's fields are handed over by column, with counts as integers
                        ' and positions rounded to whole pixels; the returned markup is written as
                        ' one line.
                        Dim HtmlTimbre As Object = GenerateHtmlTimbreAnnee(CInt(Donnees(i, 7)), CInt(Donnees(i, 18)), Donnees(i, 8), Donnees(i, 9), dCoeff1, Donnees(i, 0), Donnees(i, 1), Donnees(i, 2), CInt(PosGauche), CInt(PosHaut), bNumerotation, bEncadrement, bFondNoir, bPhotos, bClassés, True, bZoom, Donnees(i, 11), Donnees(i, 12), Donnees(i, 13), Donnees(i, 14), Donnees(i, 15), Donnees(i, 16), Donnees(i, 17), Donnees(i, 19), Donnees(i, 20), bEnNoirEtBlanc)
                        Writer.WriteLine(HtmlTimbre)
                    End If
                Next
                Writer.WriteLine("</HTML>")
                Writer.Flush()
                Writer.Close()
                ' The progress label is hidden only on normal completion; after an exception it
                ' stays as it was.
                Label_ExportMC.Visible = False
            Catch ex As Exception
                ' Any failure while writing gives an empty string instead of the path, and Finally
                ' still disposes the writer.
                Return ""
            Finally
                ' Writer is Nothing when the StreamWriter constructor itself failed.
                If Writer IsNot Nothing Then Writer.Dispose()
            End Try
            ' The path is returned once the file has been written.
            Return NomFichier
        End If
    End Function
End Class
