// SubCostRange5ToMinus3 derives from AbstractSubstitutionCost of the NuGet package SimMetrics.Net.
global using SimMetrics.Net.API;
