' Kinds of parameter value, numbered from 1, so 0 names none.
Namespace Parameters
<Serializable()> Public Enum TipoParametro
    TString = 1
    TDouble = 2
    TInteger = 3
    TData = 4
End Enum
End Namespace
