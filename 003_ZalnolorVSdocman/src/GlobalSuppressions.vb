Imports System.Diagnostics.CodeAnalysis

<Assembly: SuppressMessage("Microsoft.Design", "CA1020:AvoidNamespacesWithFewTypes")> 
