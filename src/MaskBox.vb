''' <summary>
''' A text box that limits and checks its input by a chosen kind (number, postal code, phone,
''' e-mail, URL or password) and raises events when the user asks to search or confirms a value.
''' Keys are filtered in KeyPress, pasted or assigned text is rechecked in TextChanged, and the full
''' format is checked in Validating, which keeps focus and shows an error through ErrorProvider1
''' when it fails. An optional search button is added to the parent's Controls over the box's right
''' edge, and is placed again on parent change, layout, move and resize. An optional watermark is
''' written as real text when focus is lost. The Text getter hides the watermark and, for passwords,
''' returns a hash of the typed text instead of the text.
''' </summary>
Public Class MaskBox
    Inherits System.Windows.Forms.TextBox

#Region "evento key pesquisa"
    ''' <summary>
    ''' Raised by Carrega, by Enter and by every Leave, so a handler can run more than once for the
    ''' same value.
    ''' </summary>
    Public Event Carregar_Dados()
    Public Event Key_Enter(ByVal sender As Object)
    ''' <summary>
    ''' Raised by F4 in KeyDown and by a click on btnPesquisa; in both cases the sender is this box.
    ''' </summary>
    Public Event Key_Pesquisa(ByVal sender As Object)
#End Region

#Region "Atributos"
    Private _valuetype As Tipo
    Private _tamanho As Tamanho
    Private _necessario As Boolean
    Private _negativos As Boolean
    ''' <summary>
    ''' The enum member's name is what CryptoConfig.CreateFromName looks up in the Text getter, so
    ''' renaming a member changes which algorithm is asked for.
    ''' </summary>
    Private _hash As Hash
    ''' <summary>
    ''' Shares DefaultColorName with the DefaultValue attribute on Cor_de_Fundo, so the designer
    ''' treats Khaki as the default and writes no value for it.
    ''' </summary>
    Private _backColor As Color = Color.FromName(DefaultColorName)

    Private _Cor_Marca_Agua As Color = Color.Gray
    ''' <summary>
    ''' The current culture's decimal separator, read once in the constructor. A culture change
    ''' after that is not seen by KeyPress.
    ''' </summary>
    Private separador As String

    ''' <summary>
    ''' The Text getter returns "" whenever the raw text equals this string, so text typed to match
    ''' it exactly also reads back as empty.
    ''' </summary>
    Private _Texto_Marca_Agua As String = "F4 p/procurar"
    Private _Select_Text As Boolean = False

    Private Const DefaultColorName As String = "Khaki"

#End Region

#Region "Construtor"
    Sub New()
        InitializeComponent()
        separador = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' ValueType still holds its default here. A kind set later applies the link style through
        ' the ValueType setter.
        If _valuetype = Tipo.E_Mail OrElse _valuetype = Tipo.URL Then
            Alterar_Links_Style()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Makes E_Mail and URL boxes look like links, to go with the Ctrl+click handling in
    ''' MaskBox_Click.
    ''' </summary>
    Private Sub Alterar_Links_Style()
        ForeColor = SystemColors.HotTrack
        Font = New Font(Font, FontStyle.Underline)
        Cursor = Cursors.Hand
    End Sub

    <System.ComponentModel.Description("Indica de que tipo é o controlo.")> _
    Public Property ValueType() As Tipo
        Get
            Return _valuetype
        End Get
        Set(ByVal vartipo As Tipo)
            _valuetype = vartipo
            ' Only Password masks its characters; every other kind clears PasswordChar so the text
            ' shows again.
            If vartipo = Tipo.Password Then
                PasswordChar = "*"
            Else
                PasswordChar = ""
            End If
            If _valuetype = Tipo.E_Mail OrElse _valuetype = Tipo.URL Then
                Alterar_Links_Style()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Indica se o preenchimento é obrigatório.")> _
    Public Property Necessario() As Boolean
        Get
            Return _necessario
        End Get
        Set(ByVal varNecessario As Boolean)
            _necessario = varNecessario
        End Set
    End Property

    <System.ComponentModel.Description("Caso o tipo seja numérico qual o seu tamanho.")> _
    Public Property Numero_Tamanho() As Tamanho
        Get
            Return _tamanho
        End Get
        Set(ByVal vartam As Tamanho)
            _tamanho = vartam
        End Set
    End Property

    <System.ComponentModel.Description("Indica se pode conter números negativos.")> _
    Public Property Negativo() As Boolean
        Get
            Return _negativos
        End Get
        Set(ByVal var As Boolean)
            _negativos = var
        End Set
    End Property

    <System.ComponentModel.Description("Indica se o texto é selecionado quando o controlo recebe o focus."), _
    ComponentModel.DefaultValue(False)> _
    Public Property Seleciona() As Boolean
        Get
            Seleciona = _Select_Text
        End Get
        Set(ByVal var As Boolean)
            _Select_Text = var
        End Set
    End Property

    <System.ComponentModel.Description("Indica o algoritmo de hash que vai ser usado.")> _
    Public Property Hash_Tipo() As Hash
        Get
            Return _hash
        End Get
        Set(ByVal varhash As Hash)
            _hash = varhash
        End Set
    End Property

    ''' <summary>
    ''' Code in this class reads Me.Text where the watermark must count as empty, and MyBase.Text
    ''' where the raw characters matter.
    ''' </summary>
    Public Overrides Property Text() As String
        'Pode evitar armazenar passwords em texto simples, utilizando um Hash
        Get
            If MyBase.Text = Texto_Marca_Agua Then
                Return ""
            Else
                ' A non-empty password is turned into UTF-16 bytes, hashed, and returned as
                ' dash-separated hex pairs; a 20-byte hash gives 59 characters (40 hex digits plus
                ' 19 dashes). The setter stores the raw text, so reading back never returns what
                ' was written.
                If ValueType = Tipo.Password And MyBase.Text <> "" Then
                    Dim Encoder As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Dim Buffer() As Byte
                    Buffer = Encoder.GetBytes(MyBase.Text)
                    Dim Oalg As System.Security.Cryptography.HashAlgorithm = System.Security.Cryptography.CryptoConfig.CreateFromName(_hash.ToString)
                    Dim NewBuffer() As Byte = Oalg.ComputeHash(Buffer)
                    Return BitConverter.ToString(NewBuffer)
                Else
                    Return MyBase.Text
                End If
            End If
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the Text setter, this one writes the raw text and then raises Carregar_Dados so
    ''' handlers can react to the loaded value.
    ''' </summary>
    Public WriteOnly Property Carrega() As String
        Set(ByVal value As String)
            MyBase.Text = value
            RaiseEvent Carregar_Dados()
        End Set
    End Property

#Region "Cor de Fundo"
    <System.ComponentModel.Description("Define a cor de fundo quando o controlo recebe o focus."), _
    System.ComponentModel.Category("Appearance"), _
    ComponentModel.DefaultValue(GetType(Color), DefaultColorName)> _
    Public Property Cor_de_Fundo() As Color
        Get
            Return _backColor
        End Get
        Set(ByVal value As Color)
            _backColor = value
        End Set
    End Property
#End Region

#Region "Botão de pesquisa.."
    <ComponentModel.Description("Indica se quer botão de pesquisa."), _
    ComponentModel.DefaultValue(False)> _
    Public Property Botao_Pesquisa() As Boolean
        Get

            Return _Botao_Pesquisa
        End Get
        Set(ByVal value As Boolean)
            ' Calling the placement routine right away makes the button appear or go without
            ' waiting for a parent or layout change.
            _Botao_Pesquisa = value
            MaskBox_ParentChanged(Nothing, Nothing)
        End Set
    End Property
    Private _Botao_Pesquisa As Boolean

#End Region

#Region "Marca de água"
    <ComponentModel.Description("Indica se quer marca de água."), _
    ComponentModel.DefaultValue(False)> _
    Public Property Marca_Agua() As Boolean
        Get
            Return _Marca_Agua
        End Get
        Set(ByVal value As Boolean)
            ' The placement routine also runs here, even though it deals only with the search
            ' button.
            _Marca_Agua = value
            MaskBox_ParentChanged(Nothing, Nothing)
        End Set
    End Property

    Private _Marca_Agua As Boolean

    <ComponentModel.Description("Indica o texto que quer na marca de água."), _
    ComponentModel.DefaultValue("F4 p/procurar")> _
    Public Property Texto_Marca_Agua() As String
        Get
            Return _Texto_Marca_Agua
        End Get
        Set(ByVal value As String)
            ' Must be read before the field changes: Me.Text returns "" for the current watermark
            ' only while it still matches _Texto_Marca_Agua.
            Dim vazia As Boolean = (Me.Text = "")
            _Texto_Marca_Agua = value
            ' The new watermark fills an empty box, or replaces the old one, only while the box
            ' does not have focus.
            If Marca_Agua AndAlso vazia AndAlso Not Focused Then
                MyBase.Text = value
            End If
        End Set
    End Property

#End Region

#Region "Click"
    Private Sub MaskBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' ModifierKeys must equal Control exactly, so Ctrl+Shift+click does nothing. An e-mail is
        ' opened as a mailto address, and a URL is handed to the shell as it is.
        If Not String.IsNullOrEmpty(sender.Text) AndAlso Control.ModifierKeys = Keys.Control Then
            If ValueType = Tipo.E_Mail Then
                Process.Start("mailto:" & sender.Text)
            ElseIf ValueType = Tipo.URL Then
                Process.Start(sender.Text)
            End If
        End If
    End Sub
#End Region

#Region "Disposed"
    Private Sub MaskBox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' btnPesquisa lives in the parent's Controls, not in this box, so it is taken off the
        ' parent here.
        If btnPesquisa.Parent IsNot Nothing Then
            btnPesquisa.Parent.Controls.Remove(btnPesquisa)
        End If
    End Sub
#End Region

#Region "Teclas"

    Private Sub MaskBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Setting e.Handled drops the typed character. Any exception is swallowed, and the key
        ' then goes through.
        Try
            If Not Me.ReadOnly Then
                Select Case ValueType
                    Case Tipo.Numero
                        ' Each non-digit key other than backspace is refused, with two exceptions:
                        ' a single "-" typed at position 0 when Negativo is set, and a single
                        ' culture separator when the size is T_Decimal.
                        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back AndAlso Not Me.ReadOnly Then
                            If ((_negativos AndAlso e.KeyChar = "-") AndAlso (Me.SelectionStart = 0) AndAlso (MyBase.Text.IndexOf("-") = -1)) _
                                OrElse (Numero_Tamanho = Tamanho.T_Decimal AndAlso e.KeyChar = separador AndAlso MyBase.Text.IndexOf(separador) = -1) Then
                            Else
                                e.Handled = True
                            End If
                        ElseIf (MyBase.Text <> "" And e.KeyChar <> ControlChars.Back) AndAlso Not Me.ReadOnly AndAlso MyBase.SelectionLength <= 0 Then
                            If Testar_Numero(MyBase.Text & e.KeyChar) Then
                                MyBase.ForeColor = Color.Black
                            Else
                                MyBase.ForeColor = Color.Red
                                e.Handled = True
                            End If
                        End If

                    Case Tipo.Codigo_Postal
                        ' 10 is the length of the longest accepted form, 5-4 digits. Only
                        ' backspace is let through, or a key when the whole text is selected so
                        ' that it replaces the text.
                        If (MyBase.TextLength = 10 And MyBase.SelectionLength <> MyBase.Text.Length) AndAlso e.KeyChar <> ControlChars.Back Then
                            e.Handled = True
                            Exit Sub
                        End If
                        ' Digits and backspace are allowed. A hyphen is allowed once, at position
                        ' 4 or 5, which is right after a 4- or 5-digit first part.
                        If (Char.IsNumber(e.KeyChar) Or e.KeyChar = ControlChars.Back) OrElse ((e.KeyChar = "-") And ((Me.SelectionStart = 4) Or (Me.SelectionStart = 5)) And (MyBase.Text.IndexOf("-") = -1)) Then
                        Else
                            e.Handled = True
                        End If

                    Case Tipo.Telefone
                        ' Digits and backspace are allowed, and "+" only at the start; Validating
                        ' then checks the whole number.
                        If (Char.IsNumber(e.KeyChar) Or e.KeyChar = ControlChars.Back) OrElse (e.KeyChar = "+" And Me.SelectionStart = 0) Then
                        Else
                            e.Handled = True
                        End If
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MaskBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Read-only boxes raise no events. Enter raises Key_Enter before Carregar_Dados.
        If Not Me.ReadOnly Then
            If e.KeyCode = Keys.F4 Then
                RaiseEvent Key_Pesquisa(sender)
            ElseIf e.KeyCode = Keys.Enter Then
                RaiseEvent Key_Enter(sender)
                RaiseEvent Carregar_Dados()
            End If
        End If
    End Sub
#End Region

#Region "Leave"
    Private Sub MaskBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        RaiseEvent Carregar_Dados()
    End Sub
#End Region

#Region "Validação do valor"

    ''' <summary>
    ''' Checks that the text converts to the chosen size under the current culture. After trimming,
    ''' a lone "-" passes as a negative still being typed. For example, "3000000000" fails for T_Int
    ''' but passes for T_Long. T_MAX accepts only digits, or empty text. A failure sets the error
    ''' message; Validated clears it.
    ''' </summary>
    Private Function Testar_Numero(ByVal texto As String) As Boolean
        Select Case Numero_Tamanho
            Case Tamanho.T_Int
                Try
                    If texto.Trim = "-" Then
                        'Caso em que é número negativo
                    Else
                        Dim test As Integer = Convert.ToInt32(texto)
                    End If
                Catch ex As Exception
                    ErrorProvider1.SetError(Me, "O número a introduzir tem de ser um inteiro.")
                    Return False
                End Try

            Case Tamanho.T_Long
                Try
                    If texto.Trim = "-" Then
                        'Caso em que é número negativo
                    Else
                        Dim test As Long = Convert.ToInt64(texto)
                    End If
                Catch ex As Exception
                    ErrorProvider1.SetError(Me, "O número a introduzir tem de ser um long.")
                    Return False
                End Try

            Case Tamanho.T_DOUBLE
                Try
                    If texto.Trim = "-" Then
                        'Caso em que é número negativo
                    Else
                        Dim test As Double = Convert.ToDouble(texto)
                    End If
                Catch ex As Exception
                    ErrorProvider1.SetError(Me, "O número a introduzir tem de ser um double.")
                    Return False
                End Try
            Case Tamanho.T_MAX 'Infinito
                If Not System.Text.RegularExpressions.Regex.IsMatch(texto, "(^\d*$)") Then
                    ErrorProvider1.SetError(Me, "Só pode ter números.")
                    Return False
                End If
            Case Tamanho.T_Decimal
                Try
                    If texto.Trim = "-" Then
                        'Caso em que é número negativo
                    Else
                        Dim test As Decimal = Convert.ToDecimal(texto)
                    End If
                Catch ex As Exception
                    ErrorProvider1.SetError(Me, "O número a introduzir tem de ser um Decimal.")
                    Return False
                End Try
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Like Testar_Numero, but a lone "-" is not excused, and the raw text is erased on failure.
    ''' Erasing raises TextChanged, which skips empty text.
    ''' </summary>
    Private Function Testar_Numero_E_Limpar(ByVal texto As String) As Boolean
        Select Case Numero_Tamanho
            Case Tamanho.T_Int
                Try
                    Dim test As Integer = Convert.ToInt32(texto)
                Catch ex As Exception
                    MyBase.Text = ""
                    ErrorProvider1.SetError(Me, "O número a introduzir tem de ser um inteiro.")
                    Return False
                End Try

            Case Tamanho.T_Long
                Try
                    Dim test As Long = Convert.ToInt64(texto)
                Catch ex As Exception
                    MyBase.Text = ""
                    ErrorProvider1.SetError(Me, "O número a introduzir tem de ser um long.")
                    Return False
                End Try

            Case Tamanho.T_DOUBLE
                Try
                    Dim test As Double = Convert.ToDouble(texto)
                Catch ex As Exception
                    MyBase.Text = ""
                    ErrorProvider1.SetError(Me, "O número a introduzir tem de ser um double.")
                    Return False
                End Try
            Case Tamanho.T_MAX 'Infinito
                If Not System.Text.RegularExpressions.Regex.IsMatch(texto, "(^\d*$)") Then
                    MyBase.Text = ""
                    ErrorProvider1.SetError(Me, "Só pode ter números.")
                    Return False
                End If
            Case Tamanho.T_Decimal
                Try
                    Dim test As Decimal = Convert.ToDecimal(texto)
                Catch ex As Exception
                    MyBase.Text = ""
                    ErrorProvider1.SetError(Me, "O número a introduzir tem de ser um Decimal.")
                    Return False
                End Try
        End Select
        Return True
    End Function

    Private Sub MaskBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
        Dim ehErrado As Boolean = False

        ' The Me.Text checks skip empty text and the watermark, while the patterns test the raw
        ' text. Password, and any kind not listed, is never checked.
        Select Case ValueType
            Case Tipo.Codigo_Postal
                ' Empty text, or the watermark, always passes. Accepted forms are 4, 4-3, 5 or 5-4
                ' digits, with surrounding spaces allowed.
                If (Me.Text <> "") Then ehErrado = Not System.Text.RegularExpressions.Regex.IsMatch(MyBase.Text, "^\s*(\d{4}|(\d{4}-\d{3})|\d{5}|(\d{5}-\d{4}))\s*$")
            Case Tipo.E_Mail
                If (Me.Text <> "") Then ehErrado = Not System.Text.RegularExpressions.Regex.IsMatch(MyBase.Text, "^([\w-]+\.)*?[\w-]+@[\w-]+\.([\w-]+\.)*?[\w]+$")
            Case Tipo.Numero
                If (Me.Text <> "") Then ehErrado = Not Me.Testar_Numero(MyBase.Text)
            Case Tipo.Telefone
                ' An optional leading "+" followed by at most 20 digits.
                If (Me.Text <> "") Then ehErrado = Not System.Text.RegularExpressions.Regex.IsMatch(MyBase.Text, "^[+]?[0-9]{0,20}$")
            Case Tipo.URL
                If (Me.Text <> "") Then ehErrado = Not System.Text.RegularExpressions.Regex.IsMatch(MyBase.Text, "^(((ht|f)tp(s?))\://)?(www.|[a-zA-Z0-9].)[a-zA-Z0-9\-\.]+\.[a-zA-Z]{2,6}(\:[0-9]+)*(/($|[a-zA-Z0-9\.\,\;\?\'\\\+&%\$#\=~_\-]+))*$")
        End Select

        If ehErrado Then
            MyBase.ForeColor = Color.Red
            Me.ErrorProvider1.SetError(Me, "Formato de incorrecto.")
            ' Cancelling keeps focus in the box until the text is valid or empty.
            e.Cancel = True
        Else
            MyBase.ForeColor = Color.Black
        End If
    End Sub

    Private Sub MaskBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated
        Me.ErrorProvider1.Clear()
    End Sub

    ''' <summary>
    ''' Only shows the empty-field message. It does not look at the text or at Necessario, so the
    ''' caller decides when to call it, and end_validate removes the message.
    ''' </summary>
    Public Sub validate()
        Me.ErrorProvider1.SetError(Me, "Não poder estar vazia.")
    End Sub

    Public Sub end_validate()
        Me.ErrorProvider1.Clear()
    End Sub
#End Region


#Region "Key Press"

    Private Sub MaskBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        Try
            MyBase.BackColor = _backColor
            ' Black text replaces the red error colour and the grey watermark colour.
            MyBase.ForeColor = System.Drawing.Color.Black

            ' Selecting everything while the watermark shows lets the first key typed replace it.
            If (Seleciona) OrElse ((Marca_Agua) AndAlso (Me.Text = "")) Then
                Me.SelectAll()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MaskBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged
        ' This also catches pasted or assigned text, which KeyPress never sees. A lone "-" passes
        ' Testar_Numero and is kept, and the watermark is left alone.
        If _valuetype = Tipo.Numero AndAlso Me.Text.Trim <> "" Then
            If Not (Testar_Numero(MyBase.Text)) Then
                ' Assigning "" raises TextChanged again, and that second pass stops at the
                ' empty-text check.
                MyBase.Text = ""
            End If
        End If
    End Sub

#End Region

    Private Sub MaskBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick
        ' Applies the GotFocus selection rule again on each mouse click.
        If (Seleciona) OrElse ((Marca_Agua) AndAlso (Me.Text = "")) Then
            Me.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' The sender and e arguments are unused, so the setters and Layout call this routine with
    ''' Nothing.
    ''' </summary>
    Private Sub MaskBox_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ParentChanged

        'tenta remover o botão de pesquisa
        If btnPesquisa.Parent IsNot Nothing Then
            ' Taking the button off any earlier parent first stops it being left behind when the
            ' box moves to another container.
            btnPesquisa.Parent.Controls.Remove(btnPesquisa)
        End If

        If Me.Parent IsNot Nothing Then
            If Botao_Pesquisa Then
                Me.Parent.Controls.Add(btnPesquisa)
                ' The button is a square as tall as the box, covering its right end. For a 150x20
                ' box at (100,20), the button is 20x20 at (230,20).
                btnPesquisa.Size = New Size(Size.Height, Size.Height)
                btnPesquisa.Location = New Point(Me.Location.X + Me.Size.Width - btnPesquisa.Size.Height, Me.Location.Y)
                btnPesquisa.TabStop = False
                ' Kept out of the tab order so keyboard focus goes through the box, where F4 does
                ' the same job.
                btnPesquisa.Name = "btn" & Me.Name & "Pesquisa"
                btnPesquisa.BringToFront()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on every layout pass, removing the button and adding it back each time.
    ''' </summary>
    Private Sub MaskBox_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles MyBase.Layout
        MaskBox_ParentChanged(Nothing, Nothing)
    End Sub

    Private Sub MaskBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        If (Me.ValueType = Tipo.Numero) AndAlso (Me.Text <> "") Then
            ' Invalid numbers are erased on leaving the box, and so is a lone "-" left from
            ' typing.
            Testar_Numero_E_Limpar(MyBase.Text)
        End If
        ' The background goes back to white, not to the BackColor the box had before focus.
        MyBase.BackColor = Color.White
        ' The watermark is written as text and shown in _Cor_Marca_Agua. The Text getter hides it
        ' from readers.
        If (Marca_Agua) AndAlso (Me.Text = "") Then
            Me.Text = Texto_Marca_Agua
            MyBase.ForeColor = _Cor_Marca_Agua
        End If
    End Sub

    Private Sub MaskBox_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        ' Moves and sizes the button even when it is not on the parent, so the geometry is already
        ' right if it is added later.
        Ajusta_Tamanho()
    End Sub

    Private Sub btnPesquisa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPesquisa.Click
        ' Gives the same result as F4, so a single Key_Pesquisa handler serves both.
        RaiseEvent Key_Pesquisa(Me)
    End Sub

    Private Sub MaskBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Ajusta_Tamanho()
    End Sub

    ''' <summary>
    ''' Uses the same geometry as the placement routine but never adds or removes the button.
    ''' </summary>
    Private Sub Ajusta_Tamanho()
        'Redimensiona quando controle é redimensionado
        btnPesquisa.Size = New Size(Size.Height, Size.Height)
        btnPesquisa.Location = New Point(Me.Location.X + Me.Size.Width - btnPesquisa.Size.Height, Me.Location.Y)
        btnPesquisa.BringToFront()
    End Sub

End Class
