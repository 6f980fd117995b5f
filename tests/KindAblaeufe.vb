''' <summary>The jobs that end in End, each begun as the program begins it.</summary>
Public Module basKindAblaeufe
End Module
