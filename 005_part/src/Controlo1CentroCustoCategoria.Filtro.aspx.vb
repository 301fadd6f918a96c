' Turns a stored filter definition into input fields on the page. imputFiltro builds the filter's
' SQL with LordaVex.FuncoesWeb.CriaSqlFiltro, reads the rows through FastExecReader, and maps each
' row that asks for a user value ("?" in Valor) onto one of six fixed label, value-box and
' date-box slots. The row's position decides the slot, not the count of prompting rows, so a row
' without "?" leaves its slot hidden. After the rows are placed, one of the Pesquisar3 to
' Pesquisar6 search buttons is shown, chosen by how many rows the filter returned.
Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page


#Region "Subrotina que trata o funcionamento dos filtros."
    ''' <summary>
    ''' Filtro selects the filter whose SQL is built. The result is always the empty string, because
    ''' imputFiltro is set to "" and never changed before the Return, so callers only get the effect
    ''' on the page controls.
    ''' </summary>
    Public Function imputFiltro(ByVal Filtro As Integer, ByVal intEsta_Opcao As Integer) As String
        Dim Dt_FiltroTotal As New DataTable '// Cria a tabela do filtro.
        Dim strSQLFiltro As String '// Variável que possuí o Sql do filtro para execução.
        Dim Local As Integer = 1 '// Ciclo que serve para encontrar todos os valores.

        strSQLFiltro = LordaVex.FuncoesWeb.CriaSqlFiltro(Filtro) '// Cria o Sql do filtro a ser executado.

        Dt_FiltroTotal = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSQLFiltro) '// Executa a tabela do filtro.

        imputFiltro = ""
        ' With no rows only lblMsg changes, and the slots and buttons keep whatever visibility
        ' they already had.
        If Dt_FiltroTotal.Rows.Count = 0 Then
            lblMsg.Text = "O filtro não tem nenhuma linha."
            lblMsg.Visible = True
        Else
            ' Every slot is hidden first, so a filter with fewer prompting rows than the one shown
            ' before leaves no stale fields on screen.
            LabelValor1.Visible = False
            txtFiltroValor1.Visible = False
            txtFiltroData1.Visible = False
            LabelValor2.Visible = False
            txtFiltroValor2.Visible = False
            txtFiltroData2.Visible = False
            LabelValor3.Visible = False
            txtFiltroValor3.Visible = False
            txtFiltroData3.Visible = False
            LabelValor4.Visible = False
            txtFiltroValor4.Visible = False
            txtFiltroData4.Visible = False
            LabelValor5.Visible = False
            txtFiltroValor5.Visible = False
            txtFiltroData5.Visible = False
            LabelValor6.Visible = False
            txtFiltroValor6.Visible = False
            txtFiltroData6.Visible = False

            ' The search buttons are hidden here as well, so that exactly one of them is switched
            ' back on after the loop.
            Pesquisar3.Visible = False
            Pesquisar4.Visible = False
            Pesquisar5.Visible = False
            Pesquisar6.Visible = False

            Local = 1
            ' Local is 1-based and reads row Local - 1. Rows past the sixth are still read but
            ' match no slot, so they produce no field.
            Do While Local <= Dt_FiltroTotal.Rows.Count

                ' Only rows whose Valor is non-null and exactly "?" get a field. AndAlso stops
                ' CStr from running on a DBNull value.
                If IsDBNull(Dt_FiltroTotal.Rows(Local - 1).Item("Valor")) = False AndAlso CStr(Dt_FiltroTotal.Rows(Local - 1).Item("Valor")) = "?" Then
                    Dim strFiltro_Descricao As String
                    If IsDBNull(Dt_FiltroTotal.Rows(Local - 1).Item("Descricao")) = True Then
                        strFiltro_Descricao = ""
                    Else
                        strFiltro_Descricao = CStr(Dt_FiltroTotal.Rows(Local - 1).Item("Descricao"))
                    End If
                    Dim strFiltro_Operador As String
                    If IsDBNull(Dt_FiltroTotal.Rows(Local - 1).Item("DescricaoOperador")) = True Then
                        strFiltro_Operador = ""
                    Else
                        ' The operator text has "Semelhante" replaced by an empty string through
                        ' StrTran before it goes into the label. Null columns become empty
                        ' strings, so the label concatenation never meets DBNull.
                        strFiltro_Operador = LordaVex.FuncoesWeb.StrTran(CStr(Dt_FiltroTotal.Rows(Local - 1).Item("DescricaoOperador")), "Semelhante", "", 0, 0)
                    End If
                    Dim strFiltro_Valor As String
                    If IsDBNull(Dt_FiltroTotal.Rows(Local - 1).Item("ValorFiltro")) = True Then
                        strFiltro_Valor = ""
                    Else
                        strFiltro_Valor = "" & CStr(Dt_FiltroTotal.Rows(Local - 1).Item("ValorFiltro"))
                    End If

                    If Local = 1 Then
                        ' A Tipo of 2, as read by Val, shows the date box for this slot. Any other
                        ' value, including one Val reads as 0, shows the plain value box. Either
                        ' box is prefilled with ValorFiltro.
                        If Val(Dt_FiltroTotal.Rows(Local - 1).Item("Tipo")) = 2 Then
                            txtFiltroData1.Visible = True
                            txtFiltroData1.Text = strFiltro_Valor
                        Else
                            txtFiltroValor1.Visible = True
                            txtFiltroValor1.Text = strFiltro_Valor
                        End If
                        LabelValor1.Visible = True
                        ' The label joins description, a space, the operator and a colon; for
                        ' example, description "Conta" with operator "=" gives "Conta =:".
                        LabelValor1.Text = strFiltro_Descricao & " " & strFiltro_Operador & ":"
                        ' Only the first slot takes focus, and only when the first row prompts for
                        ' a value.
                        If txtFiltroData1.Visible Then txtFiltroData1.Focus() Else txtFiltroValor1.Focus()
                    ElseIf Local = 2 Then
                        If Val(Dt_FiltroTotal.Rows(Local - 1).Item("Tipo")) = 2 Then
                            txtFiltroData2.Visible = True
                            txtFiltroData2.Text = strFiltro_Valor
                        Else
                            txtFiltroValor2.Visible = True
                            txtFiltroValor2.Text = strFiltro_Valor
                        End If
                        LabelValor2.Visible = True
                        LabelValor2.Text = strFiltro_Descricao & " " & strFiltro_Operador & ":"
                    ElseIf Local = 3 Then
                        If Val(Dt_FiltroTotal.Rows(Local - 1).Item("Tipo")) = 2 Then
                            txtFiltroData3.Visible = True
                            txtFiltroData3.Text = strFiltro_Valor
                        Else
                            txtFiltroValor3.Visible = True
                            txtFiltroValor3.Text = strFiltro_Valor
                        End If
                        LabelValor3.Visible = True
                        LabelValor3.Text = strFiltro_Descricao & " " & strFiltro_Operador & ":"
                    ElseIf Local = 4 Then
                        If Val(Dt_FiltroTotal.Rows(Local - 1).Item("Tipo")) = 2 Then
                            txtFiltroData4.Visible = True
                            txtFiltroData4.Text = strFiltro_Valor
                        Else
                            txtFiltroValor4.Visible = True
                            txtFiltroValor4.Text = strFiltro_Valor
                        End If
                        LabelValor4.Visible = True
                        LabelValor4.Text = strFiltro_Descricao & " " & strFiltro_Operador & ":"
                    ElseIf Local = 5 Then
                        If Val(Dt_FiltroTotal.Rows(Local - 1).Item("Tipo")) = 2 Then
                            txtFiltroData5.Visible = True
                            txtFiltroData5.Text = strFiltro_Valor
                        Else
                            txtFiltroValor5.Visible = True
                            txtFiltroValor5.Text = strFiltro_Valor
                        End If
                        LabelValor5.Visible = True
                        LabelValor5.Text = strFiltro_Descricao & " " & strFiltro_Operador & ":"
                    ElseIf Local = 6 Then
                        If Val(Dt_FiltroTotal.Rows(Local - 1).Item("Tipo")) = 2 Then
                            txtFiltroData6.Visible = True
                            txtFiltroData6.Text = strFiltro_Valor
                        Else
                            txtFiltroValor6.Visible = True
                            txtFiltroValor6.Text = strFiltro_Valor
                        End If
                        LabelValor6.Visible = True
                        LabelValor6.Text = strFiltro_Descricao & " " & strFiltro_Operador & ":"
                    End If
                End If

                ' When the loop ends, Local equals the row count plus one. For example, 4 rows
                ' leave Local at 5, which shows Pesquisar4. Up to 3 rows show Pesquisar3, 5 rows
                ' show Pesquisar5, and 6 or more show Pesquisar6.
                Local = Local + 1
            Loop
            '// Faz com que o botão de pesquisar desça se todos os outros filtros já estiverem aparecendo.
            If Local <= 4 Then
                Pesquisar3.Visible = True
            ElseIf Local = 5 Then
                Pesquisar4.Visible = True
            ElseIf Local = 6 Then
                Pesquisar5.Visible = True
            Else
                Pesquisar6.Visible = True
            End If
        End If

        Return imputFiltro

    End Function
#End Region

End Class
