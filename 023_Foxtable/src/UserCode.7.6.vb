Imports Foxtable
Partial Public Module UserCode
End Module
