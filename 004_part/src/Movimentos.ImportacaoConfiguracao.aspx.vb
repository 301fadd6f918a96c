' Sets up and shows how import files map onto the materials tables for the option held in
' intEsta_Opcao. CarregaCombosCamposImportacao first makes sure the fixed definitions for table
' codes 1 to 5 exist in FixaImportacaoTabelas and FixaImportacaoCampos, inserting any that are
' missing, and then fills the field combo for one table. btnConfigurarImportacao_Click drives the
' rest: it reads the selected file's saved settings into the text boxes, then reloads the mapping
' grid, the combos and, for table 1 only, the code conversion grid. The RowDataBound handlers hide
' helper columns and preselect dropdowns from them, and paging rebinds the conversion grid from a
' fresh query. Every query is built by concatenating values into the SQL text, so numeric
' arguments must arrive as plain numbers.
Imports System.Data.OleDb
Imports System.Web.HttpContext
Imports System.Web.UI.WebControls

Imports LordaVex.DAL
Imports LordaVex.DAL.OLEDB
Imports LordaVex.WEB.CTRLWEB
Imports LordaVex.LIB

Partial Public Class Movimentos
    Inherits System.Web.UI.Page

#Region " CriarConfigurarImportacao "
    ''' <summary>
    ''' Runs five independent guarded blocks, one per table code, then binds
    ''' cboCodigoCampoImportacao. Each guard looks up one marker field for that table, and appending
    ''' "" to the scalar result turns a missing row into an empty string. That block's inserts
    ''' therefore run only while its marker field is absent. strTabelaSeleccionada is pasted
    ''' unquoted into the final query, so it must hold a numeric table code such as "1".
    ''' </summary>
    Private Sub CarregaCombosCamposImportacao(ByVal strTabelaSeleccionada As String)

        Dim lngAux As Long
        Dim strSql As String

        ' Table 1's block is skipped once NumeroEmpregado, the last of its four fields to be
        ' inserted, exists for this option; until then every call repeats the whole block, the
        ' delete included.
        If LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select FixaImportacaoCampos.Campo From FixaImportacaoCampos Where FixaImportacaoCampos.Opcao=" & intEsta_Opcao & " And FixaImportacaoCampos.CodigoTabela=1 And FixaImportacaoCampos.Campo='NumeroEmpregado'") & "" = "" Then
            'Criar Importação - Tabela Meios Materiais Configuração
            strSql = "Delete From FixaImportacaoTabelas Where FixaImportacaoTabelas.Opcao=38 And FixaImportacaoTabelas.CodigoTabela>=6"
            ' Removes table definitions with code 6 or higher for option 38, a literal here rather
            ' than intEsta_Opcao, before table 1 is defined; the affected-row count in lngAux is
            ' not read.
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) " & _
                        " values( " & intEsta_Opcao & ", 1, 'MeiosMateriaisConversaoCodigos', 'Meios Materiais Conversão Códigos')"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            'CAMPOS
            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 1, 'Tipo', 'Tipo', -1, 1)"
            ' Chave is -1 for key fields and 0 for the others, so table 1 is keyed on Tipo plus
            ' CodigoExterno, while CodigoMaterial and NumeroEmpregado are the mapped values.
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 1, 'CodigoExterno', 'Código Externo', -1, 0)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 1, 'CodigoMaterial', 'Código Material', 0, 0)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 1, 'NumeroEmpregado', 'Número Empregado', 0, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)
        End If

        ' Table 2 is guarded by its first field, Entrada, and is keyed on Entrada plus Armazem;
        ' unlike table 1, nothing is deleted before it is defined.
        If LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select FixaImportacaoCampos.Campo From FixaImportacaoCampos Where FixaImportacaoCampos.Opcao=" & intEsta_Opcao & " And FixaImportacaoCampos.CodigoTabela=2 And FixaImportacaoCampos.Campo='Entrada'") & "" = "" Then
            'Criar Importação - Tabela Meios Materiais Entradas
            strSql = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) " & _
                        " values( " & intEsta_Opcao & ", 2, 'MeiosMateriaisEntradas', 'Meios Materiais Entradas')"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            'CAMPOS
            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 2, 'Entrada', 'Entrada', -1, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 2, 'Armazem', 'Armazém', -1, 0)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 2, 'TipoEntrada', 'Tipo Entrada', 0, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 2, 'Situacao', 'Situação', 0, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 2, 'Data', 'Data', 0, 2)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 2, 'NumeroEmpregado', 'Número Empregado', 0, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 2, 'IdObjecto', 'Id Objecto', 0, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)
        End If
        ' Table 3 uses Data as its marker and is keyed on four fields, Entrada, Armazem, Contador
        ' and Data, so rows that share Entrada and Armazem are told apart by Contador and Data.
        If LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select FixaImportacaoCampos.Campo From FixaImportacaoCampos Where FixaImportacaoCampos.Opcao=" & intEsta_Opcao & " And FixaImportacaoCampos.CodigoTabela=3 And FixaImportacaoCampos.Campo='Data'") & "" = "" Then
            'Criar Importação - Tabela Meios Materiais Entradas Linhas
            strSql = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) " & _
                        " values( " & intEsta_Opcao & ", 3, 'MeiosMateriaisEntradasLinhas', 'Meios Materiais Entradas Linhas')"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            'CAMPOS
            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 3, 'Entrada', 'Entrada', -1, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 3, 'Armazem', 'Armazém', -1, 0)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 3, 'Contador', 'Contador', -1, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 3, 'Data', 'Data', -1, 2)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 3, 'CodigoMaterial', 'Código Material', 0, 0)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 3, 'Preco', 'Preço', 0, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)
        End If
        ' Table 4 repeats table 2's layout with Saida and TipoSaida in place of Entrada and
        ' TipoEntrada, and is guarded by Saida.
        If LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select FixaImportacaoCampos.Campo From FixaImportacaoCampos Where FixaImportacaoCampos.Opcao=" & intEsta_Opcao & " And FixaImportacaoCampos.CodigoTabela=4 And FixaImportacaoCampos.Campo='Saida'") & "" = "" Then
            'Criar Importação - Tabela Meios Materiais Saídas
            strSql = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) " & _
                        " values( " & intEsta_Opcao & ", 4, 'MeiosMateriaisSaidas', 'Meios Materiais Saídas')"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            'CAMPOS
            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 4, 'Saida', 'Saída', -1, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 4, 'Armazem', 'Armazém', -1, 0)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 4, 'TipoSaida', 'Tipo Saída', 0, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 4, 'Situacao', 'Situação', 0, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 4, 'Data', 'Data', 0, 2)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 4, 'NumeroEmpregado', 'Número Empregado', 0, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 4, 'IdObjecto', 'Id Objecto', 0, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)
        End If

        ' Table 5 repeats table 3's layout with Saida as the header number, guarded by Data and
        ' keyed on Saida, Armazem, Contador and Data.
        If LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select FixaImportacaoCampos.Campo From FixaImportacaoCampos Where FixaImportacaoCampos.Opcao=" & intEsta_Opcao & " And FixaImportacaoCampos.CodigoTabela=5 And FixaImportacaoCampos.Campo='Data'") & "" = "" Then
            'Criar Importação - Tabela Meios Materiais Saídas Linhas
            strSql = "Insert into FixaImportacaoTabelas(Opcao, CodigoTabela, Tabela, Descricao) " & _
                        " values( " & intEsta_Opcao & ", 5, 'MeiosMateriaisSaidasLinhas', 'Meios Materiais Saídas Linhas')"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            'CAMPOS
            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 5, 'Saida', 'Saída', -1, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 5, 'Armazem', 'Armazém', -1, 0)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 5, 'Contador', 'Contador', -1, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 5, 'Data', 'Data', -1, 2)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 5, 'CodigoMaterial', 'Código Material', 0, 0)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)

            strSql = "Insert Into FixaImportacaoCampos(Opcao, CodigoTabela, Campo, Descricao, Chave, Tipo) " & _
                               " Values(" & intEsta_Opcao & ", 5, 'Preco', 'Preço', 0, 1)"
            lngAux = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecNonQuery(strSql)
        End If

        'Preencher Combo 
        strSql = "SELECT '' As Campo, '' As Descricao FROM FixaImportacaoCampos " & _
                "Union SELECT FixaImportacaoCampos.Campo, FixaImportacaoCampos.Descricao " & _
                "FROM FixaImportacaoCampos Where FixaImportacaoCampos.Opcao=" & intEsta_Opcao & " And FixaImportacaoCampos.CodigoTabela=" & strTabelaSeleccionada

        ' The query above unions one blank Campo/Descricao pair with this table's fields. UNION
        ' drops duplicates, so exactly one blank entry appears however many rows
        ' FixaImportacaoCampos has. Because an empty Descricao sorts before any text, the blank
        ' becomes the first item. The blank row needs at least one row in FixaImportacaoCampos,
        ' which the seeding above provides. Campo is the stored value and Descricao the shown
        ' text.
        cboCodigoCampoImportacao.DataValueField = "Campo"
        cboCodigoCampoImportacao.DataTextField = "Descricao"
        ' Order By is appended after the union, so it sorts the combined result; the reader
        ' returned by FastExecReader is bound directly.
        cboCodigoCampoImportacao.DataSource = LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSql & " Order By Descricao")
        cboCodigoCampoImportacao.DataBind()

    End Sub
    ''' <summary>
    ''' Fills grdDadosImportacaoTabelas with one file definition laid out as rows. The first half of
    ''' the union gives one header row (Tipo 0) per ImportacaoTabelas entry, with its table
    ''' description, separator and condition. The second half gives one row per mapped field (Tipo
    ''' 1), with its order, description, source position and fixed value, joined on Opcao,
    ''' CodigoTabela and NumeroFicheiro. Both halves skip entries whose Sql column is filled.
    ''' Wrapping the union as Importacao lets strFiltro, a raw SQL condition, act on either kind of
    ''' row. The sort then puts each header before its fields in Ordem order.
    ''' </summary>
    Private Sub CarregaGrelhaImportacaoTabelas(ByVal strFiltro As String, ByVal IntCodigoTabela As Integer, ByVal intFicheiroImportacao As Integer)
        'LIGAÇÂO À BASE DE DADOS
        Dim objConn As New LordaVex.DAL.OLEDB.LigacaoOLEDB
        Dim objTabTemp As New DataTable
        Dim strSql As String

        ' Field descriptions come from FixaImportacaoCampos by matching Campo; a mapped field with
        ' no fixed definition shows a null Campo but keeps its raw name in NomeCampo.
        strSql = "Select * From ( " & _
                    "Select (Select FixaImportacaoTabelas.Descricao From FixaImportacaoTabelas " & _
                            "Where FixaImportacaoTabelas.Opcao=" & intEsta_Opcao & " And " & _
                            "FixaImportacaoTabelas.CodigoTabela=ImportacaoTabelas.CodigoTabela) As Tabela, " & _
                            "ImportacaoTabelas.Separador, " & _
                            "ImportacaoTabelas.Condicao As [Condição], " & _
                            "Null As [Ordenação], Null As Campo, Null As [Posição/Nº Coluna], Null As [Valor Fixo], ImportacaoTabelas.CodigoTabela, " & _
                            "ImportacaoTabelas.NumeroFicheiro, Null As NomeCampo, 0 As Tipo From ImportacaoTabelas " & _
                            "Where ImportacaoTabelas.Sql Is Null And ImportacaoTabelas.Opcao=" & intEsta_Opcao & " And ImportacaoTabelas.CodigoTabela=" & IntCodigoTabela & " And ImportacaoTabelas.NumeroFicheiro=" & intFicheiroImportacao & _
                    " Union " & _
                    "Select Null As Tabela, Null As Separador, " & _
                    "Null As [Condição], " & _
                    "ImportacaoCampos.Ordem As [Ordenação], (Select FixaImportacaoCampos.Descricao From FixaImportacaoCampos " & _
                    "Where FixaImportacaoCampos.Opcao=" & intEsta_Opcao & " And FixaImportacaoCampos.CodigoTabela=ImportacaoTabelas.CodigoTabela And FixaImportacaoCampos.Campo=ImportacaoCampos.Campo) As Campo, " & _
                    "ImportacaoCampos.Dados As [Posição/Nº Coluna], ImportacaoCampos.Valor As [Valor Fixo], " & _
                    "ImportacaoTabelas.CodigoTabela, ImportacaoTabelas.NumeroFicheiro, ImportacaoCampos.Campo As NomeCampo, 1 As Tipo " & _
                    "FROM ImportacaoTabelas INNER JOIN ImportacaoCampos ON " & _
                    "(ImportacaoTabelas.NumeroFicheiro = ImportacaoCampos.NumeroFicheiro) AND " & _
                    "(ImportacaoTabelas.CodigoTabela = ImportacaoCampos.CodigoTabela) AND " & _
                    "(ImportacaoTabelas.Opcao = ImportacaoCampos.Opcao) " & _
                    "Where ImportacaoTabelas.Sql Is Null And ImportacaoTabelas.Opcao=" & intEsta_Opcao & " And ImportacaoTabelas.CodigoTabela=" & IntCodigoTabela & " And ImportacaoTabelas.NumeroFicheiro=" & intFicheiroImportacao & _
                    ") As Importacao " & _
                "Where " & strFiltro & " Order By CodigoTabela, Tipo, [Ordenação]"
        If strSql <> "" Then
            ' A new LigacaoOLEDB adapter fills a new DataTable on each call, so the grid is always
            ' rebound from scratch.
            objConn.DataAdapter.SelectCommand.CommandText = strSql
            objConn.DataAdapter.Fill(objTabTemp)
            grdDadosImportacaoTabelas.DataSource = objTabTemp
            grdDadosImportacaoTabelas.DataBind()
        End If
    End Sub
    ''' <summary>
    ''' Shows every row of MeiosMateriaisConversaoCodigos, with no filter by option, sorted by Tipo
    ''' then CodigoExterno. The DataTable is not kept between requests, so this runs again on each
    ''' page change.
    ''' </summary>
    Private Sub CarregaGrelhaImportacaoMeiosMateriaisConfiguracao()
        'LIGAÇÂO À BASE DE DADOS
        Dim objConn As New LordaVex.DAL.OLEDB.LigacaoOLEDB
        Dim objTabTemp As New DataTable
        Dim strSql As String


        ' Twelve rows per page, with numeric links plus first and last buttons; these are set on
        ' every load, before binding.
        grdDadosImportacaoMeiosMateriaisConfiguracao.PageSize = 12
        grdDadosImportacaoMeiosMateriaisConfiguracao.PagerSettings.Mode = PagerButtons.NumericFirstLast
        strSql = "Select MeiosMateriaisConversaoCodigos.Tipo, " & _
        "MeiosMateriaisConversaoCodigos.CodigoExterno, " & _
        "MeiosMateriaisConversaoCodigos.CodigoMaterial, " & _
        "MeiosMateriaisConversaoCodigos.NumeroEmpregado " & _
        "From MeiosMateriaisConversaoCodigos " & _
        "Order By Tipo, CodigoExterno"
        If strSql <> "" Then
            objConn.DataAdapter.SelectCommand.CommandText = strSql
            objConn.DataAdapter.Fill(objTabTemp)
            grdDadosImportacaoMeiosMateriaisConfiguracao.DataSource = objTabTemp
            grdDadosImportacaoMeiosMateriaisConfiguracao.DataBind()
        End If
    End Sub
    ''' <summary>
    ''' Stores the new page index before rebinding; binding first would render the old page again.
    ''' </summary>
    Protected Sub grdDadosImportacaoMeiosMateriaisConfiguracao_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdDadosImportacaoMeiosMateriaisConfiguracao.PageIndexChanging
        grdDadosImportacaoMeiosMateriaisConfiguracao.PageIndex = e.NewPageIndex
        CarregaGrelhaImportacaoMeiosMateriaisConfiguracao()
    End Sub

    ''' <summary>
    ''' Turns the hidden cells 5 and 6 of each data row into dropdown selections: cell 5 carries the
    ''' material code and cell 6 the employee number. Any exception, for instance from a selection a
    ''' dropdown cannot make, lands in the catch and is shown in lblMsg instead of stopping the
    ''' page.
    ''' </summary>
    Protected Sub grdDadosImportacaoMeiosMateriaisConfiguracao_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosImportacaoMeiosMateriaisConfiguracao.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' GridView renders an empty or null cell as "&nbsp;", so stripping it turns a
                ' missing material code into "" and skips the selection.
                Dim strCodigoMaterial As String = e.Row.Cells(5).Text.Replace("&nbsp;", "")
                If strCodigoMaterial <> "" Then
                    ' The dropdown is found by ID through the row's first cell; if it is not
                    ' found, CType yields Nothing and the assignment throws into the catch.
                    CType(e.Row.Cells(0).FindControl("dropCodigoMaterial"), DropDownList).SelectedValue = strCodigoMaterial
                End If
                ' Val reads the leading digits and returns 0 for empty text. So "&nbsp;" becomes
                ' "", then 0, and leaves the DropCondomino selection untouched, while "125"
                ' becomes 125 and selects the item whose value is "125".
                Dim lngCodigoEmpregado As Long = CLng(Val(e.Row.Cells(6).Text.Replace("&nbsp;", "")))
                If lngCodigoEmpregado > 0 Then
                    CType(e.Row.Cells(0).FindControl("DropCondomino"), DropDownList).SelectedValue = CStr(lngCodigoEmpregado)
                End If
            End If
            If e.Row.RowType = DataControlRowType.Header Or e.Row.RowType = DataControlRowType.DataRow Then
                ' The header cells are hidden too, so the column titles stay in line with the
                ' hidden data cells; footer and pager rows are left as they are.
                e.Row.Cells(5).Visible = False
                e.Row.Cells(6).Visible = False
            End If

        Catch EX As Exception
            ' The error is shown in red on lblMsg, and because it is caught here, binding goes on
            ' with the next row.
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & EX.Message
            lblMsg.Visible = True
        End Try
    End Sub
    'grdDadosImportacao
    Protected Sub grdDadosImportacaoTabelas_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdDadosImportacaoTabelas.RowDataBound
        Try
            ' Hides cells 8 to 11 on every row type, with header, footer and pager included. A row
            ' with fewer than twelve cells throws on the first missing index, and the catch
            ' reports that in lblMsg.
            e.Row.Cells(8).Visible = False
            e.Row.Cells(9).Visible = False
            e.Row.Cells(10).Visible = False
            e.Row.Cells(11).Visible = False

        Catch EX As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & EX.Message
            lblMsg.Visible = True
        End Try
    End Sub
    ''' <summary>
    ''' The panel is toggled first, so the reloads below run whether the panel is being opened or
    ''' closed. With no file selected, IntTabela and IntFicheiro stay 0. The text boxes then keep
    ''' their old contents, the grid query looks for table 0 and file 0, and the field combo is
    ''' loaded for table code 0.
    ''' </summary>
    Protected Sub btnConfigurarImportacao_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnConfigurarImportacao.Click
        pnlConfigurarTabelaImportacao.Visible = Not pnlConfigurarTabelaImportacao.Visible

        Dim IntTabela As Integer
        Dim IntFicheiro As Integer

        If cboFicheiroImportacao.SelectedValue <> "" Then
            ' The file combo's value packs the table and file numbers as "table-file", so "3-2"
            ' gives table 3 and file 2. A value without a hyphen or with non-numeric parts throws
            ' here, and this method does not catch it.
            IntTabela = CInt(cboFicheiroImportacao.SelectedValue.ToString.Split("-"c)(0))
            IntFicheiro = CInt(cboFicheiroImportacao.SelectedValue.ToString.Split("-"c)(1))

            ' Four separate scalar reads load the description, separator, condition and order of
            ' the same ImportacaoTabelas row; appending "" before CStr turns a null column or a
            ' missing row into an empty text box.
            txtFicheiroImportacao.Text = CStr(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select ImportacaoTabelas.DescricaoFicheiro From ImportacaoTabelas Where ImportacaoTabelas.Opcao=" & intEsta_Opcao & " And ImportacaoTabelas.CodigoTabela=" & IntTabela & " And ImportacaoTabelas.NumeroFicheiro=" & IntFicheiro) & "")
            txtSeparadorColunas.Text = CStr(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select ImportacaoTabelas.Separador From ImportacaoTabelas Where ImportacaoTabelas.Opcao=" & intEsta_Opcao & " And ImportacaoTabelas.CodigoTabela=" & IntTabela & " And ImportacaoTabelas.NumeroFicheiro=" & IntFicheiro) & "")
            txtImportacaoCondicao.Text = CStr(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select ImportacaoTabelas.Condicao From ImportacaoTabelas Where ImportacaoTabelas.Opcao=" & intEsta_Opcao & " And ImportacaoTabelas.CodigoTabela=" & IntTabela & " And ImportacaoTabelas.NumeroFicheiro=" & IntFicheiro) & "")
            txtOrdemFicheiro.Text = CStr(LordaVex.DAL.OLEDB.LigacaoFastOLEDB.FastExecScalar("Select ImportacaoTabelas.Ordem From ImportacaoTabelas Where ImportacaoTabelas.Opcao=" & intEsta_Opcao & " And ImportacaoTabelas.CodigoTabela=" & IntTabela & " And ImportacaoTabelas.NumeroFicheiro=" & IntFicheiro) & "")
        End If

        'GRELHA DADOS IMPORTAÇÃO
        grdDadosImportacaoTabelas.Visible = True
        ' Tipo In(0,1) keeps both the header row and the field rows of the selected file.
        CarregaGrelhaImportacaoTabelas("Tipo In(0,1)", IntTabela, IntFicheiro)

        ' Quais as Tabelas Associadas ao Ficheiro
        CarregaCombosTabelasImportacao(CStr(IntTabela))

        'GRELHA Meios Materiais Configuração
        ' Quais os campos a Mapear para cada tabela associada ao ficheiro Seleccionado
        CarregaCombosCamposImportacao(CStr(IntTabela))
        ' Table code 1 is the MeiosMateriaisConversaoCodigos definition seeded above, so only that
        ' table shows and loads the conversion grid; for any other table the grid is hidden and
        ' not queried.
        grdDadosImportacaoMeiosMateriaisConfiguracao.Visible = (IntTabela = 1)
        If IntTabela = 1 Then
            CarregaGrelhaImportacaoMeiosMateriaisConfiguracao()
        End If
    End Sub

#End Region

End Class
