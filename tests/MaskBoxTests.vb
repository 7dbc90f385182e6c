' Uma MaskBox num Form, como um programa a usa. A subclasse Caixa chama os métodos On… que o
' teclado e o foco chamariam.
Public Class MaskBoxTests
    Implements IDisposable

#Region "Ajudas"
    ''' <summary>
    ''' Exposes the protected On… methods so each test can drive keyboard, focus and mouse events on
    ''' the box without user input.
    ''' </summary>
    Private Class Caixa
        Inherits MaskBox

        ' Cada tecla passa pelo KeyPress; a caixa só a escreve se não foi recusada.
        Public Sub Teclar(ByVal teclas As String)
            For Each c As Char In teclas
                ' Assigning SelectedText inserts the character at the caret and replaces any
                ' selection, so a refused key leaves the text as it was.
                If Aceita(c) Then SelectedText = c
            Next
        End Sub

        Public Function Aceita(ByVal c As Char) As Boolean
            Dim e As New KeyPressEventArgs(c)
            ' The box refuses a key by setting Handled in its KeyPress handling; Aceita reports
            ' the opposite of that flag.
            OnKeyPress(e)
            Return Not e.Handled
        End Function

        Public Sub Tecla(ByVal k As Keys)
            OnKeyDown(New KeyEventArgs(k))
        End Sub

        Public Sub Entrar()
            ' Enter comes before GotFocus, in the order a real focus change raises them.
            OnEnter(EventArgs.Empty)
            OnGotFocus(EventArgs.Empty)
        End Sub

        Public Sub Clicar()
            OnMouseClick(New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        End Sub

        ' Devolve False quando o Validating recusa a saída e o foco fica na caixa.
        Public Function Sair() As Boolean
            ' Leave, then Validating; Validated and LostFocus run only when Validating did not
            ' cancel, in the order a real focus loss follows.
            OnLeave(EventArgs.Empty)
            Dim e As New System.ComponentModel.CancelEventArgs()
            OnValidating(e)
            If e.Cancel Then Return False
            OnValidated(EventArgs.Empty)
            OnLostFocus(EventArgs.Empty)
            Return True
        End Function

        Public ReadOnly Property Erro() As String
            Get
                ' ErrorProvider returns an empty string when the control has no error, which is
                ' what the tests compare against.
                Return ErrorProvider1.GetError(Me)
            End Get
        End Property
    End Class

    Private ReadOnly form As New Form()
    ''' <summary>
    ''' Captured when the test instance is built and put back in Dispose, because Nova replaces the
    ''' thread culture.
    ''' </summary>
    Private ReadOnly culturaAntes As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

    Private Function Nova(ByVal tipo As Tipo) As Caixa
        ' pt-PT makes the comma the decimal separator, which the numeric tests type and assign.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("pt-PT")
        ' Name is set before anything else because the search button's name is built from it, as
        ' btntxtClientePesquisa shows further down.
        Dim caixa As New Caixa() With {.Name = "txtCliente", .Location = New Point(100, 10), .Size = New Size(150, 20)}
        form.Controls.Add(caixa)
        caixa.ValueType = tipo
        Return caixa
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing the form also disposes every box and button added to it.
        form.Dispose()
        System.Threading.Thread.CurrentThread.CurrentCulture = culturaAntes
    End Sub
#End Region

#Region "Número"
    <Fact>
    Public Sub Numero_Decimal_Negativo_Guarda_Digitos_Sinal_E_Separador()
        Dim caixa = Nova(Tipo.Numero)
        caixa.Numero_Tamanho = Tamanho.T_Decimal
        caixa.Negativo = True
        ' Trace: the leading minus is kept, digits pass, the first comma is the separator, x and
        ' the second comma are refused, and the trailing minus is refused, giving -12,53.
        caixa.Teclar("-12,5x,3-")
        Assert.Equal("-12,53", caixa.Text)
        Assert.True(caixa.Sair())
    End Sub

    <Fact>
    Public Sub Numero_Recusa_Sinal_Sem_Negativo_E_Separador_Fora_De_T_Decimal()
        Dim caixa = Nova(Tipo.Numero)
        caixa.Numero_Tamanho = Tamanho.T_DOUBLE
        ' Without Negativo the minus is refused, and T_DOUBLE refuses the comma, leaving 12;
        ' turning Negativo on still refuses a minus typed after digits.
        caixa.Teclar("-1,2")
        Assert.Equal("12", caixa.Text)
        caixa.Negativo = True
        caixa.Teclar("-")
        Assert.Equal("12", caixa.Text)
    End Sub

    <Fact>
    Public Sub Numero_Recusa_Tecla_Que_Excede_O_Tamanho()
        Dim caixa = Nova(Tipo.Numero)
        ' 2147483647 is Int32.MaxValue, so one more digit would overflow the default size: the key
        ' is refused, the text turns red and the error is set; T_Long lets the same key through.
        caixa.Teclar("2147483647")
        Assert.Equal(Color.Black, caixa.ForeColor)
        caixa.Teclar("0")
        Assert.Equal("2147483647", caixa.Text)
        Assert.Equal(Color.Red, caixa.ForeColor)
        Assert.Equal("O número a introduzir tem de ser um inteiro.", caixa.Erro)
        caixa.Numero_Tamanho = Tamanho.T_Long
        caixa.Teclar("0")
        Assert.Equal("21474836470", caixa.Text)
    End Sub

    <Fact>
    Public Sub Numero_Esvazia_Texto_Atribuido_E_Sinal_Sozinho_Ao_Sair()
        Dim caixa = Nova(Tipo.Numero)
        caixa.Numero_Tamanho = Tamanho.T_MAX
        ' Assigned text is checked as well as typed text: 12a is not a number and is emptied,
        ' while 23 nines, beyond the range of Long, stays under T_MAX.
        caixa.Text = "12a"
        Assert.Equal("", caixa.Text)
        caixa.Text = "99999999999999999999999"
        Assert.Equal("99999999999999999999999", caixa.Text)
        caixa.Numero_Tamanho = Tamanho.T_Int
        caixa.Negativo = True
        caixa.Text = ""
        ' A lone minus is accepted while typing but is not a number, so leaving the box empties it
        ' without blocking the exit.
        caixa.Teclar("-")
        Assert.Equal("-", caixa.Text)
        Assert.True(caixa.Sair())
        Assert.Equal("", caixa.Text)
    End Sub

    <Fact>
    Public Sub Numero_Invalido_Impede_A_Saida()
        Dim caixa = Nova(Tipo.Texto)
        ' Assigned while the box is Texto, so nothing filters it; once the box is Numero with the
        ' default integer size, 1,5 fails validation and focus stays.
        caixa.Text = "1,5"
        caixa.ValueType = Tipo.Numero
        Assert.False(caixa.Sair())
        Assert.Equal(Color.Red, caixa.ForeColor)
    End Sub
#End Region

#Region "Código postal, telefone, e-mail e URL"
    <Fact>
    Public Sub Codigo_Postal_Recusa_Formato_Errado_E_Limpa_O_Erro_Corrigido()
        Dim caixa = Nova(Tipo.Codigo_Postal)
        ' Each key passes the filter, yet the whole value fails the format check on exit;
        ' assigning a valid value clears the error, and a short value sets it again.
        caixa.Teclar("1234-5678")
        Assert.Equal("1234-5678", caixa.Text)
        Assert.False(caixa.Sair())
        Assert.Equal(Color.Red, caixa.ForeColor)
        Assert.Equal("Formato de incorrecto.", caixa.Erro)
        caixa.Text = "1234-567"
        Assert.True(caixa.Sair())
        Assert.Equal("", caixa.Erro)
        caixa.Text = "123"
        Assert.False(caixa.Sair())
        Assert.Equal("Formato de incorrecto.", caixa.Erro)
    End Sub

    <Fact>
    Public Sub Codigo_Postal_Filtra_Hifen_E_Comprimento()
        Dim caixa = Nova(Tipo.Codigo_Postal)
        ' Trace: the hyphen after two digits is refused, the one after five is kept, the letter is
        ' refused, and the last two digits would pass ten characters.
        caixa.Teclar("12-345-6789a01")
        Assert.Equal("12345-6789", caixa.Text)
        For Each valido In {"", "1234", "12345", "12345-6789"}
            caixa.Text = valido
            Assert.True(caixa.Sair(), valido)
        Next
    End Sub

    <Fact>
    Public Sub Telefone_Guarda_Digitos_E_Mais_Inicial()
        Dim caixa = Nova(Tipo.Telefone)
        ' Only a leading plus is kept; the letter and the later plus are refused. A plus followed
        ' by 21 nines passes the key filter when assigned but fails on exit.
        caixa.Teclar("+351a91+2")
        Assert.Equal("+351912", caixa.Text)
        Assert.True(caixa.Sair())
        caixa.Text = "+" & New String("9"c, 21)
        Assert.False(caixa.Sair())
    End Sub

    <Fact>
    Public Sub E_Mail_Tem_Aspeto_De_Ligacao_E_Valida_O_Endereco()
        Dim caixa = Nova(Tipo.E_Mail)
        ' An e-mail box is shown as a link: HotTrack colour, underlined font and hand cursor.
        Assert.Equal(SystemColors.HotTrack, caixa.ForeColor)
        Assert.True(caixa.Font.Underline)
        Assert.Equal(Cursors.Hand, caixa.Cursor)
        caixa.Text = "foo@bar.pt"
        Assert.True(caixa.Sair())
        ' An address without a dot after the at sign is refused on exit.
        caixa.Text = "foo@bar"
        Assert.False(caixa.Sair())
    End Sub

    <Fact>
    Public Sub URL_Tem_Aspeto_De_Ligacao_E_Valida_O_Endereco()
        Dim caixa = Nova(Tipo.URL)
        Assert.True(caixa.Font.Underline)
        ' A host name without a scheme is accepted; a single word is not.
        caixa.Text = "www.example.pt"
        Assert.True(caixa.Sair())
        caixa.Text = "exemplo"
        Assert.False(caixa.Sair())
    End Sub
#End Region

#Region "Password"
    <Fact>
    Public Sub Password_Mostra_Asteriscos_E_Le_O_Hash()
        Dim caixa = Nova(Tipo.Password)
        caixa.Teclar("ab")
        Assert.Equal("*"c, caixa.PasswordChar)
        ' Text now returns the digest of the typed ab, not the typed text: 16 hyphen-separated hex
        ' bytes, the size of an MD5 digest.
        Assert.Equal("AA-3A-79-1E-27-3B-CE-9C-F4-A2-A7-CA-A9-02-8B-36", caixa.Text)
    End Sub

    <Fact>
    Public Sub Password_Aceita_Todos_Os_Hash()
        Dim caixa = Nova(Tipo.Password)
        caixa.Teclar("ab")
        For Each h As Hash In [Enum].GetValues(GetType(Hash))
            caixa.Hash_Tipo = h
            Using alg = System.Security.Cryptography.HashAlgorithm.Create(h.ToString())
                ' Each byte takes two hex digits plus a hyphen, except the last: SHA256 gives 32
                ' bytes, so 32 × 3 − 1 = 95 characters, recomputed from the same typed password
                ' whenever Hash_Tipo changes.
                Assert.Equal((alg.HashSize \ 8) * 3 - 1, caixa.Text.Length)
            End Using
        Next
    End Sub
#End Region

#Region "Marca de água"
    <Fact>
    Public Sub Marca_De_Agua_Aparece_Vazia_E_E_Substituida()
        Dim caixa = Nova(Tipo.Texto)
        caixa.Marca_Agua = True
        caixa.Entrar()
        Assert.True(caixa.Sair())
        ' The watermark is drawn as the box's line in gray, yet Text still reports the box as
        ' empty.
        Assert.Equal("F4 p/procurar", caixa.Lines(0))
        Assert.Equal(Color.Gray, caixa.ForeColor)
        Assert.Equal("", caixa.Text)
        caixa.Entrar()
        ' On entering, the 13 characters of F4 p/procurar are selected, so the first key typed
        ' replaces the watermark.
        Assert.Equal(13, caixa.SelectionLength)
        caixa.Teclar("x")
        Assert.Equal("x", caixa.Text)
        ' With real text present, changing the watermark text does not overwrite it.
        caixa.Texto_Marca_Agua = "Nome"
        Assert.Equal("x", caixa.Text)
        ' Numa caixa que valida o texto, a marca de água não conta como texto.
        For Each valor In {Tipo.Numero, Tipo.E_Mail}
            Dim outra = Nova(valor)
            outra.Marca_Agua = True
            Assert.True(outra.Sair())
            ' The second exit starts with the watermark already shown; validation must not read it
            ' as a bad number or address, so no error is set.
            Assert.True(outra.Sair(), valor.ToString())
            Assert.Equal("F4 p/procurar", outra.Lines(0))
            Assert.Equal("", outra.Erro)
        Next
    End Sub

    <Fact>
    Public Sub Texto_Marca_Agua_Nao_Tira_O_Foco_Nem_Escreve_Sem_Marca_Agua()
        Dim caixa = Nova(Tipo.Texto)
        Dim outra = Nova(Tipo.Texto)
        ' The form is shown so that Focus and Focused reflect a real focus.
        form.Show()
        outra.Focus()
        caixa.Texto_Marca_Agua = "Nome"
        ' Without Marca_Agua, setting the watermark text writes nothing to the box.
        Assert.Empty(caixa.Lines)
        caixa.Marca_Agua = True
        caixa.Texto_Marca_Agua = "Nome"
        Assert.Equal("Nome", caixa.Lines(0))
        ' Showing the watermark must not move focus away from the other box.
        Assert.True(outra.Focused)
    End Sub
#End Region

#Region "Botão de pesquisa"
    <Fact>
    Public Sub Botao_Pesquisa_Acompanha_A_Caixa_E_Levanta_Key_Pesquisa()
        Dim caixa = Nova(Tipo.Texto)
        caixa.Botao_Pesquisa = True
        form.Show()
        ' The button is a sibling on the form, not a child of the box.
        Dim btn = form.Controls("btntxtClientePesquisa")
        Assert.False(btn.TabStop)
        ' The button is 20 by 20 at the box's right edge: 100 + 150 − 20 = 230. After SetBounds it
        ' moves to 50 + 100 − 20 = 130 and keeps its height of 20 while the box is 30 high.
        Assert.Equal(New Rectangle(230, 10, 20, 20), btn.Bounds)
        caixa.SetBounds(50, 40, 100, 30)
        Assert.Equal(New Rectangle(130, 40, 20, 20), btn.Bounds)
        Dim origem As Object = Nothing
        AddHandler caixa.Key_Pesquisa, Sub(s) origem = s
        ' A click on the button raises Key_Pesquisa with the box, not the button, as sender.
        CType(btn, Button).PerformClick()
        Assert.Same(caixa, origem)
        caixa.Botao_Pesquisa = False
        Assert.False(form.Controls.Contains(btn))
    End Sub

    <Fact>
    Public Sub Dispose_Tira_O_Botao_Do_Form()
        Dim caixa = Nova(Tipo.Texto)
        caixa.Botao_Pesquisa = True
        ' Disposing the box takes its button off the form as well, leaving no controls.
        caixa.Dispose()
        Assert.Empty(form.Controls)
        Dim outra = Nova(Tipo.Texto)
        outra.Botao_Pesquisa = True
        form.Dispose()
        Assert.True(outra.IsDisposed)
    End Sub
#End Region

#Region "Eventos"
    <Fact>
    Public Sub Teclas_E_Saida_Levantam_Os_Eventos()
        Dim caixa = Nova(Tipo.Texto)
        Dim eventos As New List(Of String)
        AddHandler caixa.Key_Pesquisa, Sub(s) eventos.Add("Key_Pesquisa")
        AddHandler caixa.Key_Enter, Sub(s) eventos.Add("Key_Enter")
        AddHandler caixa.Carregar_Dados, Sub() eventos.Add("Carregar_Dados " & caixa.Text)
        caixa.Tecla(Keys.F4)
        caixa.Tecla(Keys.Enter)
        caixa.Sair()
        caixa.Carrega = "x"
        ' The order shows that the keys raise their events first. Carregar_Dados then fires twice
        ' with empty text before Carrega is set, and once with x, so Carrega fills Text before
        ' raising it.
        Assert.Equal({"Key_Pesquisa", "Key_Enter", "Carregar_Dados ", "Carregar_Dados ", "Carregar_Dados x"}, eventos)
    End Sub

    <Fact>
    Public Sub ReadOnly_Nao_Levanta_Teclas_Nem_Filtra()
        Dim caixa = Nova(Tipo.Numero)
        caixa.ReadOnly = True
        Dim eventos As Integer = 0
        AddHandler caixa.Key_Pesquisa, Sub(s) eventos += 1
        AddHandler caixa.Key_Enter, Sub(s) eventos += 1
        caixa.Tecla(Keys.F4)
        caixa.Tecla(Keys.Enter)
        ' A read-only box raises neither F4 nor Enter events, and even a Numero box stops refusing
        ' letters.
        Assert.Equal(0, eventos)
        Assert.True(caixa.Aceita("x"c))
    End Sub
#End Region

#Region "Foco e validação"
    <Fact>
    Public Sub Foco_Pinta_Cor_De_Fundo_E_Seleciona()
        Dim caixa = Nova(Tipo.Texto)
        caixa.Text = "abc"
        caixa.Seleciona = True
        caixa.Entrar()
        ' Focus paints the background khaki and, with Seleciona on, selects all three characters.
        Assert.Equal(Color.Khaki, caixa.BackColor)
        Assert.Equal(Color.Black, caixa.ForeColor)
        Assert.Equal(3, caixa.SelectionLength)
        caixa.Sair()
        Assert.Equal(Color.White, caixa.BackColor)
        caixa.Select(0, 0)
        caixa.Clicar()
        ' With Seleciona on, a mouse click also selects the whole text again.
        Assert.Equal(3, caixa.SelectionLength)
    End Sub

    <Fact>
    Public Sub Validate_Mostra_E_End_Validate_Limpa_O_Erro()
        Dim caixa = Nova(Tipo.Texto)
        ' validate sets the empty-text error, end_validate clears it, and validate can set it
        ' again afterwards.
        caixa.validate()
        Assert.Equal("Não poder estar vazia.", caixa.Erro)
        caixa.end_validate()
        Assert.Equal("", caixa.Erro)
        caixa.validate()
        Assert.Equal("Não poder estar vazia.", caixa.Erro)
    End Sub
#End Region
End Class
