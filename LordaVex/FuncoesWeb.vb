Imports System.Configuration
Imports System.Globalization
Imports System.Linq
Imports System.Text
Imports LordaVex.DAL.OLEDB

Namespace LordaVex

    ''' <summary>General helpers of the pages: table reads, date and hour texts, counters, colours, logs.</summary>
    Partial Public Module FuncoesWeb

        Private ReadOnly FORMATOS_DATA_DIGITADA As String() = {"d-M-yyyy", "d/M/yyyy", "d-M-yyyy H:m", "d/M/yyyy H:m", "d-M-yyyy H:m:s", "d/M/yyyy H:m:s"}

        ''' <summary>strCampo of the first row of strTabela Where strCriterio, as text (flags as "-1"/"0");
        ''' strValorDefeito when there is no row, the value is NULL or the read fails.</summary>
        Public Function LerCampoTabela(ByVal strTabela As String, ByVal strCampo As String, ByVal strCriterio As String, Optional ByVal strValorDefeito As String = "") As String
            Try
                Dim valor As Object = FastExecScalar("Select " & strCampo & " From " & strTabela & " Where " & strCriterio)
                If valor Is Nothing OrElse IsDBNull(valor) Then Return strValorDefeito
                If TypeOf valor Is Boolean Then Return If(CBool(valor), "-1", "0")
                Return CStr(valor)
            Catch ex As Exception
                Return strValorDefeito
            End Try
        End Function

        Public Function LerWebConfig(ByVal strChave As String) As String
            Return ConfigurationManager.AppSettings(strChave) & ""
        End Function

        ''' <summary>A date typed or shown as dd-MM-yyyy / dd/MM/yyyy [HH:mm[:ss]] (or a Date) as a SQL literal
        ''' between strDelimitador: yyyy-MM-dd, with HH:mm:ss when it has a time. "" when it is no date.</summary>
        Public Function FormataStrData(ByVal strData As Object, ByVal strDelimitador As String) As String
            Dim dtData As Date
            If TypeOf strData Is Date Then
                dtData = strData
            ElseIf Not Date.TryParseExact(Trim(strData & ""), FORMATOS_DATA_DIGITADA, CultureInfo.InvariantCulture, DateTimeStyles.None, dtData) Then
                If Not IsDate(strData) Then Return ""
                dtData = CDate(strData)
            End If
            Return strDelimitador & dtData.ToString(If(dtData.TimeOfDay.Ticks = 0, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"), CultureInfo.InvariantCulture) & strDelimitador
        End Function

        ''' <summary>Replaces strProcura by strSubstitui, from occurrence intInicio on (0 = the first), at most
        ''' intOcorrencias times (0 = all).</summary>
        Public Function StrTran(ByVal strTexto As String, ByVal strProcura As String, Optional ByVal strSubstitui As String = "", Optional ByVal intInicio As Integer = 0, Optional ByVal intOcorrencias As Integer = 0) As String
            If strTexto Is Nothing OrElse strProcura = "" Then Return strTexto & ""
            Dim resultado As New StringBuilder
            Dim intPosicao As Integer = 0, intOcorrencia As Integer = 0, intTrocadas As Integer = 0
            Do
                Dim intEncontrada As Integer = strTexto.IndexOf(strProcura, intPosicao, StringComparison.Ordinal)
                If intEncontrada < 0 Then Exit Do
                intOcorrencia += 1
                resultado.Append(strTexto, intPosicao, intEncontrada - intPosicao)
                If intOcorrencia >= intInicio AndAlso (intOcorrencias = 0 OrElse intTrocadas < intOcorrencias) Then
                    resultado.Append(strSubstitui)
                    intTrocadas += 1
                Else
                    resultado.Append(strProcura)
                End If
                intPosicao = intEncontrada + strProcura.Length
            Loop
            Return resultado.Append(strTexto.Substring(intPosicao)).ToString()
        End Function

        ''' <summary>yyyy-MM-dd HH:mm:ss, for date literals the caller quotes.</summary>
        Public Function DataInglesaString(ByVal dtData As Date) As String
            Return dtData.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A duration stored as a date on the 1899-12-30 base (or a time of day) as H:mm.</summary>
        Public Function strSomaHoras(ByVal dtValor As Date) As String
            Return TextoSomaHoras(dtValor.ToOADate() * 1440)
        End Function

        ''' <summary>A number of minutes as H:mm.</summary>
        Public Function strSomaHoras(ByVal strMinutos As String) As String
            Return TextoSomaHoras(Val(strMinutos))
        End Function

        ' Whole minutes as H:mm, signed as given, right-aligned to 6 characters with non-breaking spaces (zero is
        ' ChrW(160) & ChrW(160) & "0:00").
        Private Function TextoSomaHoras(ByVal dblMinutos As Double) As String
            Dim lngMinutos As Long = CLng(Math.Round(Math.Abs(dblMinutos)))
            Dim strHoras As String = If(dblMinutos < 0, "-", "") & (lngMinutos \ 60) & ":" & (lngMinutos Mod 60).ToString("00")
            Return strHoras.PadLeft(6, ChrW(160))
        End Function

        ''' <summary>A time typed as 8, 830, 8:30, 8h30 or 8.30 as HH:mm; "" when it is no valid time.</summary>
        Public Function validaHorasMinutos(ByVal strHoras As String) As String
            Dim strTexto As String = Trim(strHoras & "").ToLower().Replace("h", ":").Replace(".", ":").Replace(",", ":")
            If strTexto.EndsWith(":") Then strTexto &= "0"
            If InStr(strTexto, ":") = 0 AndAlso strTexto.Length > 2 Then strTexto = strTexto.Insert(strTexto.Length - 2, ":")
            Dim strPartes As String() = strTexto.Split(":"c)
            For Each strParte As String In strPartes
                If strParte = "" OrElse strParte.Length > 2 OrElse Not strParte.All(AddressOf Char.IsDigit) Then Return ""
            Next
            If strPartes.Length > 2 OrElse CInt(strPartes(0)) > 23 OrElse (strPartes.Length = 2 AndAlso CInt(strPartes(1)) > 59) Then Return ""
            Return CInt(strPartes(0)).ToString("00") & ":" & If(strPartes.Length = 2, CInt(strPartes(1)), 0).ToString("00")
        End Function

        Public Function descMes(ByVal intMes As Integer) As String
            If intMes < 1 Or intMes > 12 Then Return ""
            Return Split("Janeiro Fevereiro Março Abril Maio Junho Julho Agosto Setembro Outubro Novembro Dezembro")(intMes - 1)
        End Function

        Public Function NomeEmpresa() As String
            Return FastExecScalar("Select NomeEmpresa From sisConfiguracaoGeral Where Codigo = 1") & ""
        End Function

        ''' <summary>Writes the binary first column of strSql's first row to strPasta & strFicheiro; False when
        ''' there is none or it cannot be written.</summary>
        Public Function ExtrairImagem(ByVal strSql As String, ByVal strPasta As String, ByVal strFicheiro As String) As Boolean
            Try
                Dim bytImagem As Byte() = TryCast(FastExecScalar(strSql), Byte())
                If bytImagem Is Nothing Then Return False
                IO.Directory.CreateDirectory(strPasta)
                IO.File.WriteAllBytes(strPasta & strFicheiro, bytImagem)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>True when table or view strTabela exists and has the column strCampo.</summary>
        Public Function TemCampo(ByVal strTabela As String, ByVal strCampo As String) As Boolean
            Try
                FastExecReader("Select " & strCampo & " From " & strTabela & " Where 1=0")
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Next counter: Max(strCampo) + lngIncremento (Min for a negative increment, going down), over
        ''' the rows of strCriterio; lngValorMinimo stands for an empty table, and an upward counter starts at
        ''' lngValorInicial at least.</summary>
        Public Function ProximoNumero(ByVal strCampo As String, ByVal strTabela As String, Optional ByVal lngIncremento As Long = 1, Optional ByVal strCriterio As String = "", Optional ByVal lngValorMinimo As Long = 0, Optional ByVal lngValorInicial As Long = 1) As Long
            Dim valor As Object = FastExecScalar("Select " & If(lngIncremento < 0, "Min(", "Max(") & strCampo & ") From " & strTabela & If(strCriterio <> "", " Where " & strCriterio, ""))
            Dim lngNumero As Long = If(IsDBNull(valor) OrElse valor Is Nothing, lngValorMinimo, CLng(valor)) + lngIncremento
            If lngIncremento > 0 AndAlso lngNumero < lngValorInicial Then lngNumero = lngValorInicial
            Return lngNumero
        End Function

        ''' <summary>"code - name" for a list entry that shows only the name; the name alone when there is no code.</summary>
        Public Function NomeCompleto(ByVal lngCodigo As Long, ByVal strNome As String) As String
            Return If(lngCodigo = 0, strNome, lngCodigo & " - " & strNome)
        End Function

        Public Function rshift(ByVal strTexto As String, ByVal strCaracter As String, ByVal intTamanho As Integer) As String
            Return strTexto.PadLeft(intTamanho, CChar(strCaracter))
        End Function

        Public Function UltimoDiaMes(ByVal dtData As Date) As Date
            Return DateSerial(Year(dtData), Month(dtData) + 1, 0)
        End Function

        ' Colours are kept as Windows RGB numbers (red + green * 256 + blue * 65536).
        Public Function ConverterCorName(ByVal lngCor As Long) As Drawing.Color
            Return Drawing.ColorTranslator.FromWin32(CInt(lngCor))
        End Function

        Public Function ConverterCorStr(ByVal lngCor As Long) As String
            Dim cor As Drawing.Color = ConverterCorName(lngCor)
            Return String.Format("#{0:X2}{1:X2}{2:X2}", cor.R, cor.G, cor.B)
        End Function

        Public Function ConverterCorRGBLong(ByVal cor As Drawing.Color) As Long
            Return Drawing.ColorTranslator.ToWin32(cor)
        End Function

        ''' <summary>Sends the browser to strUrl (app-relative "~/..." or absolute). Print buttons post to a new
        ''' window (target _blank) when so configured, so the report opens there.</summary>
        Public Sub AbrePagina(ByVal strUrl As String)
            HttpContext.Current.Response.Redirect(strUrl)
        End Sub

        Public Sub RegistaErro(ByVal intCodigo As Integer, ByVal strOrigem As String, ByVal strMensagem As String)
            FastExecNonQuery("Insert Into logErros (DataHora, NumeroEmpregado, Codigo, Origem, Mensagem) Values (?, ?, ?, ?, ?)", Now, EmpregadoDaSessao(), intCodigo, strOrigem, strMensagem)
        End Sub

        Public Sub RegistaAccao(ByVal strAccao As String)
            FastExecNonQuery("Insert Into logAccoes (DataHora, NumeroEmpregado, Accao) Values (?, ?, ?)", Now, EmpregadoDaSessao(), strAccao)
        End Sub

        Private Function EmpregadoDaSessao() As Object
            Return HttpContext.Current.Session("NumeroEmpregado")
        End Function

        ''' <summary>Sends the rows of a query to the browser as a file to download.</summary>
        Public Class StringWriter

            ''' <summary>";"-separated; the first line is strHeader, or the column names when it is empty.</summary>
            Public Sub ExportarParaCsv(ByVal strSql As String, ByVal strHeader As String, ByVal strNomeFicheiro As String)
                Dim tabela As DataTable = FastExecReader(strSql)
                Dim texto As New StringBuilder(If(strHeader <> "", strHeader, String.Join(";", Colunas(tabela, ""))) & vbCrLf)
                For Each linha As DataRow In tabela.Rows
                    texto.Append(String.Join(";", linha.ItemArray.Select(Function(v) CampoCsv(v & ""))) & vbCrLf)
                Next
                Enviar(texto.ToString(), "text/csv", strNomeFicheiro, "windows-1252")
            End Sub

            Public Sub ExportarParaExcel(ByVal strSql As String, Optional ByVal strHeader As String = "", Optional ByVal strTitulo As String = "", Optional ByVal strEncoding As String = "windows-1252", Optional ByVal strExtensao As String = ".xls")
                Enviar(TabelaHtml(strSql, strHeader, strEncoding), "application/vnd.ms-excel", strTitulo & strExtensao, strEncoding)
            End Sub

            Public Sub ExportarParaWord(ByVal strSql As String, Optional ByVal strHeader As String = "", Optional ByVal strTitulo As String = "")
                Enviar(TabelaHtml(strSql, strHeader, "windows-1252"), "application/msword", strTitulo & ".doc", "windows-1252")
            End Sub

            Private Shared Function CampoCsv(ByVal strValor As String) As String
                If strValor.IndexOfAny(";""" & vbCr & vbLf) < 0 Then Return strValor
                Return """" & strValor.Replace("""", """""") & """"
            End Function

            ' Captions: the ";"-separated strHeader, or the column names.
            Private Shared Function Colunas(ByVal tabela As DataTable, ByVal strHeader As String) As IEnumerable(Of String)
                If strHeader <> "" Then Return strHeader.Split(";"c).Select(Function(s) s.Trim())
                Return tabela.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName)
            End Function

            Private Shared Function TabelaHtml(ByVal strSql As String, ByVal strHeader As String, ByVal strEncoding As String) As String
                Dim tabela As DataTable = FastExecReader(strSql)
                Dim html As New StringBuilder("<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=" & strEncoding & """></head><body><table border=""1""><tr>")
                For Each strColuna As String In Colunas(tabela, strHeader)
                    html.Append("<th>" & HttpUtility.HtmlEncode(strColuna) & "</th>")
                Next
                For Each linha As DataRow In tabela.Rows
                    html.Append("</tr><tr>")
                    For Each valor As Object In linha.ItemArray
                        html.Append("<td>" & HttpUtility.HtmlEncode(valor & "") & "</td>")
                    Next
                Next
                Return html.Append("</tr></table></body></html>").ToString()
            End Function

            Private Shared Sub Enviar(ByVal strTexto As String, ByVal strTipo As String, ByVal strFicheiro As String, ByVal strEncoding As String)
                Dim resposta As HttpResponse = HttpContext.Current.Response
                resposta.Clear()
                resposta.ContentType = strTipo
                resposta.ContentEncoding = Encoding.GetEncoding(strEncoding)
                resposta.AddHeader("Content-Disposition", "attachment; filename=""" & strFicheiro & """; filename*=UTF-8''" & Uri.EscapeDataString(strFicheiro))
                resposta.Write(strTexto)
                resposta.End()
            End Sub

        End Class

    End Module

End Namespace
