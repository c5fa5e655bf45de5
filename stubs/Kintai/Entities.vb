' Stand-in for the maker's in-house Kintai.Entities library: the base class of every stored row.
Namespace Kintai.Entities
    Public Class Entity
        ' Set from the repository's snowflake id generator on insert when still 0.
        Public Property Id As Long
        ' Set to the local time on insert when not yet set.
        Public Property CreationTime As DateTime
    End Class
End Namespace
