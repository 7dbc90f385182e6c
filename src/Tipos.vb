''' <summary>
''' Enumerations that choose a box's value kind, numeric width and hash algorithm.
''' </summary>
Public Enum Tipo
    Texto
    Numero
    Codigo_Postal
    Telefone
    E_Mail
    URL
    Password
End Enum

Public Enum Tamanho
    T_Int
    T_Long
    T_DOUBLE
    T_MAX
    T_Decimal
End Enum

Public Enum Hash
    MD5
    SHA1
    SHA256
    SHA384
    SHA512
End Enum
