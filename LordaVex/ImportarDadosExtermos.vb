Imports System.IO
Imports System.Linq
Imports LordaVex.DAL.OLEDB

Namespace LordaVex

    ''' <summary>Import of data files sent by the user into the application's tables.</summary>
    Public Module ImportarDadosExtermos

        ''' <summary>Reads the delimited text file strFicheiro into the table (FixaImportacaoTabelas.Tabela) of import table intTabela of
        ''' option intOpcao, as its file intFicheiro describes: one row per line, each field of ImportacaoCampos that FixaImportacaoCampos lists taking the
        ''' column numbered Dados (from 1) or else the fixed Valor, as text, number or date (FixaImportacaoCampos.Tipo 0, 1, 2); a
        ''' row with the same key fields (Chave) is replaced. The file's Separador ("Chr(9)" a tab) goes before strSeparador.</summary>
        Public Sub ImportarDadosExternos(ByVal strFicheiro As String, ByVal intOpcao As Integer, ByVal intTabela As Integer, ByVal intFicheiro As Integer, ByVal strSeparador As String, ByVal blnX As Boolean)
            Dim strTabela As String = FastExecScalar("Select Tabela From FixaImportacaoTabelas Where Opcao = ? And CodigoTabela = ?", intOpcao, intTabela) & ""
            Dim strSep As String = FastExecScalar("Select Separador From ImportacaoTabelas Where Opcao = ? And CodigoTabela = ? And NumeroFicheiro = ?", intOpcao, intTabela, intFicheiro) & ""
            If strSep = "" Then strSep = strSeparador
            If strSep = "Chr(9)" Then strSep = vbTab
            Dim campos As DataRow() = FastExecReader("Select ImportacaoCampos.Campo, ImportacaoCampos.Dados, ImportacaoCampos.Valor, FixaImportacaoCampos.Chave, FixaImportacaoCampos.Tipo " &
                "From ImportacaoCampos Inner Join FixaImportacaoCampos On FixaImportacaoCampos.Opcao = ImportacaoCampos.Opcao And FixaImportacaoCampos.CodigoTabela = ImportacaoCampos.CodigoTabela And FixaImportacaoCampos.Campo = ImportacaoCampos.Campo " &
                "Where ImportacaoCampos.Opcao = ? And ImportacaoCampos.CodigoTabela = ? And ImportacaoCampos.NumeroFicheiro = ? Order By ImportacaoCampos.Ordem", intOpcao, intTabela, intFicheiro).Select()
            If strTabela = "" Or campos.Length = 0 Then Return
            Dim nomes As String() = campos.Select(Function(c) CStr(c("Campo"))).ToArray()
            Dim chaves As Integer() = Enumerable.Range(0, campos.Length).Where(Function(i) Val(campos(i)("Chave") & "") <> 0).ToArray()
            Dim strInserir As String = "Insert Into " & strTabela & " (" & String.Join(", ", nomes) & ") Values (" & String.Join(", ", nomes.Select(Function(n) "?")) & ")"
            Dim strApagar As String = "Delete From " & strTabela & " Where " & String.Join(" And ", chaves.Select(Function(i) nomes(i) & " = ?"))
            ' Numbers are read as the site's culture writes them: the point or comma that is not its decimal separator groups thousands.
            Dim strMilhares As String = If(Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator = ",", ".", ",")
            For Each strLinha As String In File.ReadAllLines(strFicheiro)
                If Trim(strLinha) = "" Then Continue For
                Dim colunas As String() = Split(strLinha, strSep)
                Dim valores(campos.Length - 1) As Object
                For i As Integer = 0 To campos.Length - 1
                    Dim intColuna As Integer = Val(campos(i)("Dados") & "")
                    Dim strValor As String = If(intColuna > 0, If(intColuna <= colunas.Length, colunas(intColuna - 1), ""), campos(i)("Valor") & "").Trim().Trim(""""c)
                    Select Case If(strValor = "", -1, Val(campos(i)("Tipo") & ""))
                        Case -1 : valores(i) = Nothing
                        Case 1 : valores(i) = CDbl(strValor.Replace(strMilhares, ""))
                        Case 2 : valores(i) = CDate(strValor)
                        Case Else : valores(i) = strValor
                    End Select
                Next
                If chaves.Length > 0 Then FastExecNonQuery(strApagar, chaves.Select(Function(i) valores(i)).ToArray())
                FastExecNonQuery(strInserir, valores)
            Next
        End Sub

    End Module

End Namespace
