' Builds one page of a stamp album as absolutely positioned HTML and writes it into Album.html in
' the application folder. GenerateHtmlPage first loads the stamps for the page from the Timbres
' table into a fixed array, then writes the page decorations and one fragment per stamp from
' GenerateHtmlTimbre, each moved down by the page index times a fixed stride. The document head,
' scripts and body tag are written only when NumeroPage is 0, and the closing tags only when
' NumeroPage equals the selected page count minus one, so callers must pass indexes 0, 1, 2… in
' order over ListBox_PagesAlbum's selection. It shares class state such as Start, OffsetXPerfo,
' LCadre, HCadre, Dossier_Appli and the BddTimbres connection, and it changes OffsetXPerfo and
' BddTimbres.
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Math
Imports System.DirectoryServices
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "Fonctions utiles pour la gestion des albums"

    ''' <summary>
    ''' Returns the path of Album.html after writing this page. It returns an empty string, and
    ''' writes nothing, when the page number text is empty or Start is 0. Frame geometry comes from
    ''' LCadre and HCadre. Every position is multiplied by dCoeff and rounded to whole pixels.
    ''' </summary>
    Function GenerateHtmlPage(ByVal sPageNumber As String,
                              ByVal sPays As String,
                              ByVal bNumerotation As Boolean,
                              ByVal bEncadrement As Boolean,
                              ByVal bFondNoir As Boolean,
                              ByVal bPhotos As Boolean,
                              ByVal dCoeff As Double,
                              ByVal bClasses As Boolean,
                              ByVal bGrille As Boolean,
                              ByVal bTextes As Boolean,
                              ByVal bZoom As Boolean,
                              ByVal bCadreExt As Boolean,
                              ByVal bCTitre As Boolean,
                              ByVal bCPage As Boolean,
                              ByVal bPhiligrane As Boolean,
                              ByVal bValeurCouleur As Boolean,
                              ByVal bPerforations As Boolean,
                              ByVal bEnNoirEtBlanc As Boolean,
                              ByVal NumeroPage As Integer)

        ' An empty page number ends the call before the database or the file is touched. Callers
        ' can test the result against "".
        If Len(sPageNumber) = 0 Then
            GenerateHtmlPage = ""
            Exit Function
        End If

        ' Start is a class-level value. While it is 0 no page is produced.
        If Start = 0 Then
            GenerateHtmlPage = ""
            Exit Function
        End If

        ' Roles of the short locals: j is the vertical stride between stacked pages in output
        ' pixels, and k is that stride in unscaled units. l is the horizontal perforation shift, m
        ' the output path, n the StreamWriter and o the number of selected pages. p buffers the
        ' header and decoration HTML. q and r are the frame's left and top, and s and t are its
        ' width and height.
        Dim i As Object
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As String
        Dim n
        Dim o As Integer
        Dim p
        Dim q
        Dim r
        Dim s
        Dim t
        Dim x As Integer
        Dim y As Integer
        Dim DansCadrePhoto_Y
        Dim DansCadrePhoto_X


        ' Row layout: 0 Numero, 1 Annee, 2 Pays, 3 and 4 the two parts of Numero2, 5 and 6 the two
        ' parts of Numero3, 7 NbTbrTotal, 8 Description, 9 ValeurCouleur, 10 Observation, 11
        ' NbOblitere. VB bounds give rows 0 to 100 and columns 0 to 11.
        Dim TimbresPage(100, 11)
        Dim NbTimbresTotal

        Dim cmdListePays As OleDb.OleDbCommand
        Dim rstListePays As OleDb.OleDbDataReader

        NbTimbresTotal = 0

        'Recuperer les timbres de la page à l'affichage
        j = 1122
        k = j * NumeroPage / dCoeff

        ' The shift is OffsetXPerfo scaled by dCoeff and clamped between (LCadre-210)/2 and
        ' (210-LCadre)/2. Each clamp also nudges the stored OffsetXPerfo 0.26 back toward the
        ' range, so the change carries into later calls. For example, LCadre 190 gives bounds -10
        ' and 10, and OffsetXPerfo 5 with dCoeff 3 gives l = 15. That is clamped to 10, and
        ' OffsetXPerfo becomes 4.74. Without perforations l stays 0.
        If bPerforations Then
            l = OffsetXPerfo * dCoeff
            x = (210 - LCadre) / 2
            y = (LCadre - 210) / 2
            If l < y Then
                l = y
                OffsetXPerfo += 0.26
            End If
            If l > x Then
                l = x
                OffsetXPerfo -= 0.26
            End If
        End If


        'Remettre a jour la base de données...
        Using BddTimbres
            Try

                ' If sPays is one of the countries in Liste_Pays, the query selects that country's
                ' stamps that belong to no lot, highest Numero first. Otherwise sPays is treated
                ' as a lot name and matched against Lot. Both forms need Numero2 and Numero3 to be
                ' filled, because those hold the placement.
                If Not Liste_Pays.Items.IndexOf(sPays) = -1 Then
                    ' la requête est : colonne Numero trié par ordre décroissant
                    cmdListePays = New OleDb.OleDbCommand("SELECT Numero, Annee, Pays, Numero2, Numero3, Page, NbTbrTotal, Description, ValeurCouleur, Observation, NbOblitere FROM Timbres where Page=? and (Lot IS NULL) and (Numero2 IS NOT NULL) and (Numero3 IS NOT NULL) and Pays=" + GetStringSQL(sPays) + " ORDER BY Numero DESC", BddTimbres)
                Else
                    cmdListePays = New OleDb.OleDbCommand("SELECT Numero, Annee, Pays, Numero2, Numero3, Page, NbTbrTotal, Description, ValeurCouleur, Observation, NbOblitere FROM Timbres where (Numero2 IS NOT NULL) and (Numero3 IS NOT NULL) and Page=? and Lot=" + GetStringSQL(sPays), BddTimbres)
                End If
                ' OleDb binds "?" placeholders by position, not by name, so this single parameter
                ' fills the Page placeholder in either query.
                cmdListePays.Parameters.AddWithValue("@Page", sPageNumber)

                rstListePays = cmdListePays.ExecuteReader()

                ' Each row is checked again against the page number as text. A row whose Page
                ' converts to a different string is skipped.
                While rstListePays.Read()

                    'Nouvel enregistrement
                    If CType(rstListePays(5), String) = sPageNumber Then


                        ' Missing text fields become "" and missing counts become "0". This lets
                        ' later CType calls and string concatenation work without null checks.
                        TimbresPage(NbTimbresTotal, 0) = CType(rstListePays(0), String)
                        'Numero

                        TimbresPage(NbTimbresTotal, 1) = CType(rstListePays(1), String)
                        'Annee

                        TimbresPage(NbTimbresTotal, 2) = CType(rstListePays(2), String)
                        'Pays

                        TimbresPage(NbTimbresTotal, 9) = ""
                        ' Line breaks are removed from ValeurCouleur so the value stays on one
                        ' line inside the generated HTML.
                        If Not IsDBNull(rstListePays(8)) Then TimbresPage(NbTimbresTotal, 9) = CType(rstListePays(8), String).Replace(vbCrLf, "")
                        'ValeurCouleur

                        TimbresPage(NbTimbresTotal, 10) = ""
                        ' Spaces in Observation are replaced by non-breaking space entity text, so
                        ' a browser keeps the observation on one line.
                        If Not IsDBNull(rstListePays(9)) Then TimbresPage(NbTimbresTotal, 10) = CType(rstListePays(9), String).Replace(" ", "&nbsp")
                        'Observation

                        TimbresPage(NbTimbresTotal, 7) = "0"
                        If Not IsDBNull(rstListePays(6)) Then TimbresPage(NbTimbresTotal, 7) = CType(rstListePays(6), String)
                        'NbTimbresDentelles

                        TimbresPage(NbTimbresTotal, 11) = "0"
                        If Not IsDBNull(rstListePays(10)) Then TimbresPage(NbTimbresTotal, 11) = CType(rstListePays(10), String)
                        'NbTimbresOblitere

                        TimbresPage(NbTimbresTotal, 8) = ""
                        If Not IsDBNull(rstListePays(7)) Then TimbresPage(NbTimbresTotal, 8) = CType(rstListePays(7), String)
                        'Description


                        Dim sPageNumerosTimbre As Object = ""
                        Dim sTextesTimbre As Object = ""


                        If Not IsDBNull(rstListePays(3)) Then

                            sPageNumerosTimbre = CType(rstListePays(3), String)

                        End If

                        If Not IsDBNull(rstListePays(4)) Then

                            sTextesTimbre = CType(rstListePays(4), String)

                        End If

                        ' Defaults of "0" place a stamp at 0,0 when its Numero2 or Numero3 has no
                        ' "x" separator.
                        TimbresPage(NbTimbresTotal, 3) = "0"
                        TimbresPage(NbTimbresTotal, 4) = "0"
                        TimbresPage(NbTimbresTotal, 5) = "0"
                        TimbresPage(NbTimbresTotal, 6) = "0"

                        Dim iPos
                        Dim iSaveNum As Integer

                        ' Numero2 is read as "XxY". For example, "35x120" stores 35 in column 3
                        ' and "120" in column 4; Mid with length 20 takes the rest of the text. A
                        ' part that is not numeric makes CType throw, and the outer Catch then
                        ' ends reading for the whole page.
                        iPos = InStr(1, sPageNumerosTimbre, "x")

                        If iPos > 0 Then
                            'Trouvé
                            TimbresPage(NbTimbresTotal, 3) = CType(Mid(sPageNumerosTimbre, 1, iPos - 1), Integer)
                            iSaveNum = CType(Mid(sPageNumerosTimbre, iPos + 1, 20), Integer)
                            TimbresPage(NbTimbresTotal, 4) = CType(iSaveNum, String)
                        End If

                        ' Numero3 is split the same way but kept as text. For example, "2x7" gives
                        ' "2" in column 5 and "7" in column 6, which the stamp loop passes on as
                        ' DansCadrePhoto_Y and DansCadrePhoto_X.
                        iPos = InStr(1, sTextesTimbre, "x")

                        If iPos > 0 Then
                            'Trouvé



                            TimbresPage(NbTimbresTotal, 5) = Mid(sTextesTimbre, 1, iPos - 1)
                            TimbresPage(NbTimbresTotal, 6) = Mid(sTextesTimbre, iPos + 1, 20)

                        End If

                        NbTimbresTotal = NbTimbresTotal + 1

                        ' When the count reaches 100 it is pulled back to 99. Every further row
                        ' then overwrites row 99, so at most 100 stamps are kept and index 100 is
                        ' never used.
                        If NbTimbresTotal > 99 Then NbTimbresTotal = NbTimbresTotal - 1
                    End If

                End While

                rstListePays.Close()

            Catch e As Exception
                ' On any error the connection is closed and reading stops. Rows already stored in
                ' TimbresPage are still written.
                BddTimbres.Close()
            End Try

            ' A fresh connection is opened before the Using block disposes the old one. That way
            ' BddTimbres is open again for the next call, whether or not an error occurred.
            BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()

        End Using

        ' With one page selected, Album.html is deleted and then rewritten. With several, the
        ' writer below opens in append mode on every call, so the pages pile up in the order of
        ' the calls.
        If ListBox_PagesAlbum.SelectedItems.Count = 1 And IO.File.Exists(Dossier_Appli & "\Album.html") Then System.IO.File.Delete(Dossier_Appli & "\Album.html")
        m = Dossier_Appli & "\Album.html"

        ' o drives two things: background repeat (none for a single page, vertical for several)
        ' and the height of the spacer image.
        o = ListBox_PagesAlbum.SelectedItems.Count
        If ListBox_PagesAlbum.SelectedItems.Count > 1 Then
            n = New System.IO.StreamWriter(m, True, System.Text.Encoding.UTF8)
        Else
            n = New System.IO.StreamWriter(m, False, System.Text.Encoding.UTF8)
        End If

        ' p collects the head, scripts, body attributes and decorations. They are written with one
        ' WriteLine before the stamps.
        p = ""

        ' Only the first page opens the document. Later calls add body content to the same file.
        If NumeroPage = 0 Then
            'Premier fichier
            n.WriteLine("<HTML>")
        End If

        ' The frame is centred on a 210 by 297 page, which are A4 proportions, and moved right by
        ' l. For example, LCadre 190, HCadre 277 and l 0 give q 10 and r 10. Multiplying by dCoeff
        ' 3 puts the frame at 30 px left and 30 px top.
        q = (210 - LCadre) / 2 + l
        r = (297 - HCadre) / 2
        s = (LCadre)
        t = (HCadre)

        If NumeroPage = 0 Then
            p = p & "<head><meta charset='utf-8'>" & vbCrLf
        End If

        ' The drag script is added on every call where zoom is on and perforations are off. It
        ' lets elements of class dragclass be moved with the mouse. A tooltip shows the element's
        ' id and its position times zoom, and on release the id is stored in dernierselect's
        ' valueid.
        If bZoom And bPerforations = False Then
            p = p & "<style type=""text/css"">.dragclass{position : relative;cursor:hand;}</style>" & vbCrLf
            p = p & "<style type=""text/css"">#dhtmltooltip{position:absolute;" & vbCrLf
            p = p & "font-family:arial;font-size:12px;height:20px;font-weight:bold;border:1px solid orange;" & vbCrLf
            p = p & "padding:1px;background-color:lightyellow;visibility:hidden;z-index: 10000;" & vbCrLf
            p = p & "filter: progid:DXImageTransform.Microsoft.Shadow(color=gray,direction=135);}</style>" & vbCrLf
            p = p & "<script type=""text/javascript"">" & vbCrLf
            p = p & "if (document.getElementById){" & vbCrLf
            p = p & "(function(){" & vbCrLf
            p = p & "var n=-5;var dragok=false;var y,x,d="""",dy,dx;" & vbCrLf
            p = p & "function move(e){if(!e)e=window.event;" & vbCrLf
            p = p & "var objTooltip=document.getElementById(""dhtmltooltip"");" & vbCrLf
            ' zoom is 10 divided by the trackbar value, so a value of 4 gives 2.5. Under a
            ' comma-decimal culture the text is "2,5", and the comma is replaced so JavaScript
            ' reads a number.
            p = p & "var zoom=" & CType((10 / TrackBar1.Value), String).Replace(",", ".") & ";" & vbCrLf
            p = p & "var xToolTip=dx+e.clientX-x;var yToolTip=dy+e.clientY-y;" & vbCrLf
            p = p & "objTooltip.style.left = xToolTip-5;objTooltip.style.top = yToolTip-25;" & vbCrLf
            p = p & "objTooltip.innerHTML="" · "" + d.id + "" · "" + parseInt(xToolTip*zoom+0.25) + ""x"" + parseInt(yToolTip*zoom+0.25) + "" ·"";" & vbCrLf
            p = p & "objTooltip.style.visibility=""visible"";" & vbCrLf
            p = p & "if(dragok){d.style.left=dx+e.clientX-x+""px"";d.style.top=dy+e.clientY-y+""px"";return false;}}" & vbCrLf
            p = p & "function down(e){if (!e) e = window.event;" & vbCrLf
            p = p & "var temp = (typeof e.target != ""undefined"")?e.target:e.srcElement;" & vbCrLf
            p = p & "if (temp.tagName != ""HTML""|""BODY"" && temp.className != ""dragclass"")" & vbCrLf
            p = p & "{temp = (typeof temp.parentNode != ""undefined"")?temp.parentNode:temp.parentElement;}" & vbCrLf
            p = p & "if (temp.className == ""dragclass"")" & vbCrLf
            p = p & "{if (window.opera){document.getElementById(""Q"").focus();}" & vbCrLf
            p = p & "dragok = true;temp.style.zIndex = n;d = temp;" & vbCrLf
            p = p & "dx=parseInt(temp.style.left);dy=parseInt(temp.style.top);" & vbCrLf
            p = p & "x=e.clientX;y=e.clientY;" & vbCrLf
            p = p & "var objTooltip=document.getElementById(""dhtmltooltip"");" & vbCrLf
            p = p & "var zoom=" & CType((10 / TrackBar1.Value), String).Replace(",", ".") & ";" & vbCrLf
            p = p & "var xToolTip=dx;var yToolTip=dy;" & vbCrLf
            p = p & "objTooltip.style.left = xToolTip-5;objTooltip.style.top = yToolTip-25;" & vbCrLf
            p = p & "objTooltip.innerHTML="" · "" + d.id + "" · "" + parseInt(xToolTip*zoom+0.25) + ""x"" + parseInt(yToolTip*zoom+0.25) + "" ·"";" & vbCrLf
            p = p & "objTooltip.style.visibility=""visible"";" & vbCrLf
            p = p & "document.onmousemove=move;" & vbCrLf
            p = p & "return false;}}" & vbCrLf
            p = p & "function up(){dragok=false;document.onmousemove=null;" & vbCrLf
            p = p & "var objTooltip=document.getElementById(""dhtmltooltip"");" & vbCrLf
            p = p & "objTooltip.style.visibility=""hidden"";" & vbCrLf
            p = p & "var objDernierSelect = document.getElementById(""dernierselect"");" & vbCrLf
            p = p & "objDernierSelect.valueid = d.id;}" & vbCrLf
            p = p & "document.onmousedown=down;document.onmouseup = up;})();}" & vbCrLf
            p = p & "</script>" & vbCrLf
        End If

        ' The hover script defines doTooltip and hideTip. They fill a tipDiv, created by
        ' document.write, with a table holding an image and text. The tip follows the mouse and
        ' flips left or upward when it would pass the window edge.
        If cbSouris.Checked Then
            p = p & "<script type=""text/javascript"">" & vbCrLf
            p = p & "var dom = (document.getElementById) ? true : false;" & vbCrLf
            p = p & "var ns5 = (!document.all && dom || window.opera) ? true: false;" & vbCrLf
            p = p & "var ie5 = ((navigator.userAgent.indexOf(""MSIE"")>-1) && dom) ? true : false;" & vbCrLf
            p = p & "var ie4 = (document.all && !dom) ? true : false;" & vbCrLf
            p = p & "var nodyn = (!ns5 && !ie4 && !ie5 && !dom) ? true : false;" & vbCrLf
            p = p & "var origWidth, origHeight;" & vbCrLf
            p = p & "if (nodyn) { event = ""nope"" }" & vbCrLf
            p = p & "var tipFollowMouse= true,tipWidth= 10, offX= 10, offY= 10;" & vbCrLf
            p = p & "var tipFontFamily= ""Verdana, arial, helvetica, sans-serif"";" & vbCrLf
            p = p & "var tipFontSize= ""8pt"",tipFontColor= ""#000000"", tipBgColor= ""#FFFFFF"";" & vbCrLf
            p = p & "var tipBorderColor= ""#000080"",tipBorderWidth= 2,tipBorderStyle= ""ridge"",tipPadding= 1;" & vbCrLf
            p = p & "var startStr = '<table width="" ' + tipWidth + '""><tr><td align=""center"" width=""100%""><img src="" ';" & vbCrLf
            p = p & "var tooltip, tipcss;" & vbCrLf
            p = p & "function initTip() {" & vbCrLf
            p = p & "if (nodyn) return;" & vbCrLf
            p = p & "tooltip = (ie4)? document.all['tipDiv']: (ie5||ns5)? document.getElementById('tipDiv'): null; tipcss = tooltip.style;" & vbCrLf
            p = p & "if (ie4||ie5||ns5) {" & vbCrLf
            p = p & "tipcss.width = tipWidth+""px"";tipcss.fontFamily = tipFontFamily;tipcss.fontSize = tipFontSize;" & vbCrLf
            p = p & "tipcss.color = tipFontColor; tipcss.backgroundColor = tipBgColor; tipcss.borderColor = tipBorderColor;" & vbCrLf
            p = p & "tipcss.borderWidth = tipBorderWidth+""px""; tipcss.padding = tipPadding+""px""; tipcss.borderStyle = tipBorderStyle;}" & vbCrLf
            p = p & "if (tooltip&&tipFollowMouse) {document.onmousemove = trackMouse;}}" & vbCrLf
            p = p & "window.onload = initTip;" & vbCrLf
            p = p & "var t1,t2, tipOn = false;" & vbCrLf
            p = p & "function doTooltip(evt, img, sText, Largeur, Hauteur) {" & vbCrLf
            p = p & "var midStr = '"" border=""0"" width= ' + Largeur + ' Height=  ' + Hauteur + ' ></td></tr><tr><td valign=""top"">', endStr = '</td></tr></table>';" & vbCrLf
            p = p & "if (!tooltip) return; if (t1) clearTimeout(t1);	if (t2) clearTimeout(t2);" & vbCrLf
            p = p & "tipOn = true; var curBgColor = tipBgColor; curFontColor = tipFontColor;" & vbCrLf
            p = p & "if (ie4||ie5||ns5) {" & vbCrLf
            p = p & "var tip = startStr + img + midStr + '<span style=""font-family:' + tipFontFamily + '; font-size:' + tipFontSize + '; color:' + curFontColor + ';"">' + sText + '</span>' + endStr;" & vbCrLf
            p = p & "tipcss.backgroundColor = curBgColor; tooltip.innerHTML = tip;}" & vbCrLf
            p = p & "if (!tipFollowMouse) positionTip(evt);" & vbCrLf
            p = p & "else t1=setTimeout(""tipcss.visibility='visible'"",100);}" & vbCrLf
            p = p & "var mouseX, mouseY;" & vbCrLf
            p = p & "function trackMouse(evt) {" & vbCrLf
            p = p & "standardbody=(document.compatMode==""CSS1Compat"")? document.documentElement : document.body" & vbCrLf
            p = p & "mouseX = (ns5)? evt.pageX: window.event.clientX + standardbody.scrollLeft;" & vbCrLf
            p = p & "mouseY = (ns5)? evt.pageY: window.event.clientY + standardbody.scrollTop;" & vbCrLf
            p = p & "if (tipOn) positionTip(evt);}" & vbCrLf
            p = p & "function positionTip(evt) {" & vbCrLf
            p = p & "if (!tipFollowMouse) {" & vbCrLf
            p = p & "mouseX = (ns5)? evt.pageX: window.event.clientX + standardbody.scrollLeft;" & vbCrLf
            p = p & "mouseY = (ns5)? evt.pageY: window.event.clientY + standardbody.scrollTop;}" & vbCrLf
            p = p & "var tpWd = (ie4||ie5)? tooltip.clientWidth: tooltip.offsetWidth;" & vbCrLf
            p = p & "var tpHt = (ie4||ie5)? tooltip.clientHeight: tooltip.offsetHeight;" & vbCrLf
            p = p & "var winWd = (ns5)? window.innerWidth-20+window.pageXOffset: standardbody.clientWidth+standardbody.scrollLeft;" & vbCrLf
            p = p & "var winHt = (ns5)? window.innerHeight-20+window.pageYOffset: standardbody.clientHeight+standardbody.scrollTop;" & vbCrLf
            p = p & "if ((mouseX+offX+tpWd)>winWd) tipcss.left = mouseX-(tpWd+offX)+""px"";" & vbCrLf
            p = p & "else tipcss.left = mouseX+offX+""px"";" & vbCrLf
            p = p & "if ((mouseY+offY+tpHt)>winHt) tipcss.top = winHt-(tpHt+offY)+""px"";" & vbCrLf
            p = p & "else tipcss.top = mouseY+offY+""px"";" & vbCrLf
            p = p & "if (!tipFollowMouse) t1=setTimeout(""tipcss.visibility='visible'"",100);}" & vbCrLf
            p = p & "function hideTip() {" & vbCrLf
            p = p & "if (!tooltip) return; t2=setTimeout(""tipcss.visibility='hidden'"",100); tipOn = false;}" & vbCrLf
            p = p & "document.write('<div id=""tipDiv"" style=""position:absolute; visibility:hidden; z-index:10000""></div>')" & vbCrLf
            p = p & "</script>" & vbCrLf
        End If

        ' The body tag is opened here without ">". Exactly one of the background blocks below
        ' finishes its attributes and closes it.
        If NumeroPage = 0 Then p = p & "</head>" & vbCrLf
        If NumeroPage = 0 Then p = p & "<body bgcolor=white "

        ' The first FILIGRANE image that exists is used as the page background, checked in the
        ' order JPG, GIF, PNG. If none exists, only the repeat text is added, which still closes
        ' the body tag.
        If bPhiligrane And bPerforations = False And NumeroPage = 0 Then
            Dim sFondPage
            Dim bTrouveJPG
            Dim bTrouveGIF
            Dim bTrouvePNG

            sFondPage = "FILIGRANE"

            bTrouveJPG = System.IO.File.Exists(Dossier_Appli & "\Photos\" & sFondPage & ".JPG")
            bTrouveGIF = System.IO.File.Exists(Dossier_Appli & "\Photos\" & sFondPage & ".GIF")
            bTrouvePNG = System.IO.File.Exists(Dossier_Appli & "\Photos\" & sFondPage & ".PNG")

            If bTrouveJPG = False And bTrouveGIF = False And bTrouvePNG = False Then
                If o = 1 Then
                    p = p & " background-repeat: no-repeat>"
                Else
                    p = p & " background-repeat: repeat-y>"
                End If
            Else
                If bTrouveJPG Then
                    p = p & "style=""background-image: url('./Photos/FILIGRANE.JPG');"
                ElseIf bTrouveGIF Then
                    p = p & "style=""background-image: url('./Photos/FILIGRANE.GIF');"
                ElseIf bTrouvePNG Then
                    p = p & "style=""background-image: url('./Photos/FILIGRANE.PNG');"
                End If

                If o = 1 Then
                    p = p & " background-repeat: no-repeat;"">"
                Else
                    p = p & " background-repeat: repeat-y;"">"
                End If
            End If
        End If

        ' The same search is made for a PERFORATIONS image. The watermark block requires
        ' perforations to be off, so these two blocks never both write.
        If bPerforations And NumeroPage = 0 Then

            Dim sPerforations
            Dim bTrouveJPG
            Dim bTrouveGIF
            Dim bTrouvePNG

            sPerforations = "PERFORATIONS"

            bTrouveJPG = System.IO.File.Exists(Dossier_Appli & "\Photos\" & sPerforations & ".JPG")
            bTrouveGIF = System.IO.File.Exists(Dossier_Appli & "\Photos\" & sPerforations & ".GIF")
            bTrouvePNG = System.IO.File.Exists(Dossier_Appli & "\Photos\" & sPerforations & ".PNG")

            If bTrouveJPG = False And bTrouveGIF = False And bTrouvePNG = False Then
                If o = 1 Then
                    p = p & " background-repeat: no-repeat>"
                Else
                    p = p & " background-repeat: repeat-y>"
                End If
            Else
                If bTrouveJPG Then
                    p = p & "style=""background-image: url('./Photos/PERFORATIONS.JPG');"
                ElseIf bTrouveGIF Then
                    p = p & "style=""background-image: url('./Photos/PERFORATIONS.GIF');"
                ElseIf bTrouvePNG Then
                    p = p & "style=""background-image: url('./Photos/PERFORATIONS.PNG');"
                End If

                If o = 1 Then
                    p = p & " background-repeat: no-repeat;"">"
                Else
                    p = p & " background-repeat: repeat-y;"">"
                End If
            End If
        End If

        ' A grid background applies only when neither watermark nor perforations is chosen, and
        ' GRILLE.JPG is referenced without an existence check. The next block covers the case
        ' where all three are off. Together the four blocks cover every combination exactly once.
        If bGrille And bPhiligrane = False And bPerforations = False And NumeroPage = 0 Then
            p = p & "style=""background-image: url('./Photos/GRILLE.JPG');"
            If o = 1 Then
                p = p & " background-repeat: no-repeat;"">"
            Else
                p = p & " background-repeat: repeat-y;"">"
            End If
        End If
        If bGrille = False And bPhiligrane = False And bPerforations = False And NumeroPage = 0 Then
            If o = 1 Then
                p = p & " background-repeat: no-repeat;"">"
            Else
                p = p & " background-repeat: repeat-y;"">"
            End If
        End If

        ' These divs are looked up by id in the drag script, so they are written once at the top
        ' of the body.
        If NumeroPage = 0 Then
            p = p & "<div id=""dhtmltooltip""></div>" & vbCrLf
            p = p & "<div id=""dernierselect"" valueid=""""></div>" & vbCrLf
        End If

        ' The page footer sits 2 px below the frame bottom, plus the page stride. For example, r
        ' 10, t 277, dCoeff 3 and page 1 give 30 + 831 + 2 + 1122 = 1985 px. The number is
        ' right-aligned in a 100 px box that ends at the frame's right edge. A fixed site address
        ' starts at the frame's left. A third div 24 px higher holds the findepage anchor.
        If bCPage Then
            'Ajouter le numéro de la page

            p = p & "<div id=""page" & NumeroPage.ToString & """ style=""position:absolute; left:" & CType((q + s) * dCoeff, Integer) - 100 _
                    & "px; top:" & CType(r * dCoeff, Integer) + CType(t * dCoeff, Integer) + 2 + (NumeroPage * j) & "px; width=100px; height=16px" _
                    & "z-index:11; "">" _
                    & "<P ALIGN=right><font face=""" & sPoliceTextes & Chr(34) & "STYLE=" & Chr(34) & "font-size:" & CType(3 * dCoeff, Integer) & "px" & Chr(34) _
                    & " color=black>" & sPageNumber & "</p></font></div>"

            p = p & "<div id=""lien" & NumeroPage.ToString & """ style=""position:absolute; left:" & CType(q * dCoeff, Integer) _
                    & "px; top:" & CType(r * dCoeff, Integer) + CType(t * dCoeff, Integer) + 2 + (NumeroPage * j) & "px; z-index:10; "">" _
                    & "<font face=""" & sPoliceTextes & Chr(34) & "STYLE=" & Chr(34) & "font-size:" & CType(3 * dCoeff, Integer) & "px" & Chr(34) _
                    & " color=black>" & "https://www.stamp-albums.example" & "</font></div>"

            p = p & "<div id=""page" & NumeroPage.ToString & """ style=""position:absolute; left:" & CType(q * dCoeff, Integer) & "px; top:" & CType(r * dCoeff, Integer) + CType(t * dCoeff, Integer) - 24 + (NumeroPage * j) _
                & "px; z-index:10; ""><font color=white>.</font><br>" _
                    & "<a name=""findepage""><br></div>"


        End If

        ' The outer frame is drawn as four 2 px divs, each stretching BLACK.JPG. The bottom and
        ' right images are one pixel longer so the corners close. z-index -10 keeps them behind
        ' everything else.
        If bCadreExt Then
            'Ajouter le cadre extérieur...
            'Petite ligne en haut
            p = p & "<div id=""image" & NumeroPage.ToString & """ style=""position:absolute; left:" & CType(q * dCoeff, Integer) _
                    & "px; top:" & CType(r * dCoeff, Integer) + (NumeroPage * j) & "px; z-index:-10; Width=" & CType(s * dCoeff, Integer) _
                    & "px; height=2px; ""><img src=Photos/BLACK.JPG width=" & CType(s * dCoeff, Integer) & "px; height=2px; ></div>"
            'Petite ligne à gauche
            p = p & "<div id=""image" & NumeroPage.ToString & """ style=""position:absolute; left:" & CType((q) * dCoeff, Integer) _
                    & "px; top:" & CType(r * dCoeff, Integer) + (NumeroPage * j) & "px; z-index:-10; Width=2px; height=" & CType(t * dCoeff, Integer) & "px; "">" _
                    & "<img src=Photos/BLACK.JPG width=2px; height=" & CType(t * dCoeff, Integer) _
                    & "px; ></div>"
            'Petite ligne en bas
            p = p & "<div id=""image" & NumeroPage.ToString & """ style=""position:absolute; left:" & CType((q) * dCoeff, Integer) _
                    & "px; top:" & CType((r + t) * dCoeff, Integer) + (NumeroPage * j) & "px; z-index:-10; Width=" & CType(s * dCoeff, Integer) _
                    & "px; height=2px; ""><img src=Photos/BLACK.JPG width=" & CType(s * dCoeff, Integer) + 1 & "px; height=2px; ></div>"
            'Petite ligne à droite
            p = p & "<div id=""image" & NumeroPage.ToString & """ style=""position:absolute; left:" & CType((q + s) * dCoeff, Integer) _
                    & "px; top:" & CType(r * dCoeff, Integer) + (NumeroPage * j) & "px; z-index:-10; Width=2px; height=" & CType(t * dCoeff, Integer) + 1 & "px; "">" _
                    & "<img src=Photos/BLACK.JPG width=2px; height=" & CType(t * dCoeff, Integer) + 1 _
                    & "px; ></div>"

        End If

        ' The padded title is centred on the frame's top edge. A WHITE.JPG mask at z-index 2 sits
        ' behind the title text at z-index 3 and covers the frame line. For example, "France"
        ' padded to 8 characters with q 10, s 190 and dCoeff 3 gives a mask 104 px wide starting
        ' at 315 - 48 = 267 px. Changing sPays here does not affect the caller, because it is
        ' ByVal.
        If bCTitre Then

            sPays = " " & sPays & " "
            p = p & _
                            "<div id=""image" & NumeroPage.ToString & """ style=""position:absolute; left:" & CType((((q + (s / 2)) * dCoeff) - (Len(sPays) * CType(2 * dCoeff, Integer))), Integer) _
                            & "px; top:" & CType(r * dCoeff, Integer) - CType(3 * dCoeff, Integer) + (NumeroPage * j) & "px; z-index:2; Width=" & Len(sPays) * CType(4 * dCoeff, Integer) + 50 _
                            & "px; "">" _
                    & "<img src=Photos/WHITE.JPG  width=" & Len(sPays) * CType(4.25 * dCoeff, Integer) & " height=" & CType(5 * dCoeff, Integer) & "></div>"

            p = p & "<div id=""image" & NumeroPage.ToString & """ style=""position:absolute; left:" & CType(q * dCoeff, Integer) _
                    & "px; top:" & CType(r * dCoeff, Integer) - CType(5 * dCoeff, Integer) + (NumeroPage * j) & "px; z-index:3; Width=" & CType(s * dCoeff, Integer) _
                    & "px; "">" _
                    & "<center>" _
                    & "<table>" _
                    & "<tr>" _
                    & "<td style=""padding-left: 10px; padding-right: 10px"">" _
                    & "<font face=""" & sPoliceTextes & Chr(34) & "STYLE=" & Chr(34) & "font-size:" & CType(6 * dCoeff, Integer) & "px" & Chr(34) _
                    & " color=black>" _
                    & "<b>" & UCase(sPays) & "</b>" _
                    & "</font>" _
                    & "</td>" _
                    & "</tr>" _
                    & "</table>" _
                    & "</center>" _
                    & "</div>"

        End If

        ' The first page adds a 1 px wide WHITE.JPG spacer whose height covers every selected
        ' page. For example, dCoeff 3 and three pages give 867 + 2 × 1122 = 3111 px.
        Dim bFich
        bFich = System.IO.File.Exists(Dossier_Appli & "\Photos\WHITE.JPG")
        If bFich Then
            If NumeroPage = 0 Then p = p & "<img src=Photos/WHITE.JPG width=1px height=" & CType(289 * dCoeff + ((o - 1) * j), Integer) & "px;>"

        End If

        n.WriteLine(p)

        ' Finally closes the writer even when the stamp loop throws. The next call reopens the
        ' file.
        Try
        'Ecrire les objets faisant appel aux autres fichiers (timbres.htm)
        For i = 0 To NbTimbresTotal - 1


            'Positionnement de la photo
            DansCadrePhoto_Y = TimbresPage(i, 5)
            'Numéro du timbre dans la page
            DansCadrePhoto_X = TimbresPage(i, 6)

            'Décalage sur le fichier html (pour situer le timbre...)

            x = TimbresPage(i, 3) + l

            ' From the second page on, each stamp moves down by k. Its scaled position then falls
            ' on the matching stacked page.
            If NumeroPage = 0 Then
                y = TimbresPage(i, 4)
            Else
                y = TimbresPage(i, 4) + k
            End If

            ' A stamp is skipped when its x is negative or the first part of Numero3 is negative.
            ' If that part is not numeric, CDbl throws and the loop ends, with the writer still
            ' closed by Finally.
            If (x >= 0 And CDbl(DansCadrePhoto_Y) >= 0) Then
                Dim sHtml
                ' Text columns are passed as they were stored, except the obliterated count, which
                ' is converted to Integer. x and y are the shifted positions computed above.
                sHtml = GenerateHtmlTimbre(TimbresPage(i, 7),
                                                            CType(TimbresPage(i, 11), Integer),
                                                            TimbresPage(i, 8),
                                                            TimbresPage(i, 9),
                                                            dCoeff,
                                                            TimbresPage(i, 0),
                                                            TimbresPage(i, 1),
                                                            TimbresPage(i, 2),
                                                            x,
                                                            y,
                                                            DansCadrePhoto_Y,
                                                            DansCadrePhoto_X,
                                                            bNumerotation,
                                                            bEncadrement,
                                                            bFondNoir,
                                                            bPhotos,
                                                            bClasses,
                                                            bTextes,
                                                            TimbresPage(i, 10),
                                                            bZoom,
                                                            bValeurCouleur,
                                                            bEnNoirEtBlanc)

                ' A failed write for one stamp is ignored, so the remaining stamps are still
                ' written.
                Try
                    n.WriteLine(sHtml)

                Catch ex As Exception

                End Try
            End If
        Next

        '    Fermer
        If NumeroPage = ListBox_PagesAlbum.SelectedItems.Count - 1 Then n.WriteLine("</body></HTML>")
        Finally
        ' The writer is closed on every call. With several pages selected, each call appends to
        ' the file in turn.
        n.Close()
        End Try

        ' Every successful call returns the same Album.html path, whichever page it wrote.
        GenerateHtmlPage = m

    End Function

#End Region

End Class
