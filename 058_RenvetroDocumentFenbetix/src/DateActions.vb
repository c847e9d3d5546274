Option Explicit On

Imports Renvetro.Data.Fenbetix
