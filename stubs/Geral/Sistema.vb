' Stands in for Geral.Sistema, the maker's system class: the screens only create it and let it go.
Public Class Sistema
End Class
