' Um form com uma MaskBox de cada Tipo; cada evento escreve uma linha na saída padrão.
Module Exemplo

    Sub Main()
        Dim form As New Form() With {.Text = "IxtaLio.MaskBox", .ClientSize = New Size(220, 220)}
        For Each valor As Tipo In [Enum].GetValues(GetType(Tipo))
            ' Each Tipo value converts to its ordinal for the vertical position: Texto (0) sits at
            ' y = 10 and Password (6) at y = 190, so all seven boxes fit in the 220-pixel-high
            ' client area.
            Dim caixa As New MaskBox() With {.Name = "txt" & valor.ToString(), .ValueType = valor,
                                             .Location = New Point(10, 10 + 30 * valor), .Width = 200}
            Select Case valor
                Case Tipo.Texto
                    caixa.Marca_Agua = True
                    caixa.Botao_Pesquisa = True
                Case Tipo.Numero
                    caixa.Numero_Tamanho = Tamanho.T_Decimal
                    caixa.Negativo = True
            End Select
            ' Each lambda captures the caixa declared in this iteration, so every handler writes
            ' the name and current text of its own box.
            AddHandler caixa.Carregar_Dados, Sub() Escrever("Carregar_Dados", caixa)
            AddHandler caixa.Key_Enter, Sub(sender) Escrever("Key_Enter", caixa)
            AddHandler caixa.Key_Pesquisa, Sub(sender) Escrever("Key_Pesquisa", caixa)
            form.Controls.Add(caixa)
        Next
        Application.Run(form)
    End Sub

    Private Sub Escrever(ByVal evento As String, ByVal caixa As MaskBox)
        Console.WriteLine(evento & " " & caixa.Name & ": " & caixa.Text)
    End Sub

End Module
