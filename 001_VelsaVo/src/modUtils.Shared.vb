' Helpers that both programs (TaggingApp and PriraVan) share; each helper adds only its own members here.
Partial Public Module modUtils
End Module
