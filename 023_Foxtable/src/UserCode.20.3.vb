Imports Newtonsoft.Json
Imports C1.C1Zip
Imports Foxtable
Partial Public Module UserCode

End Module
