Imports Renvetro.Data.Fenbetix
Imports Renvetro.Fact
