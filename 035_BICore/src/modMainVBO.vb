Partial Module modMain

End Module
