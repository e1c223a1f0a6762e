// Stand-in for ComponentOne, written from the project's callers: namespaces the project only imports.
// Each holds an internal marker type so that the namespace exists in the assembly.
namespace C1.C1Excel { internal static class NamespaceMarker { } }
namespace C1.C1Report { internal static class NamespaceMarker { } }
namespace C1.Win.C1Report { internal static class NamespaceMarker { } }
namespace C1.C1Zip { internal static class NamespaceMarker { } }
namespace C1.Win.C1Chart { internal static class NamespaceMarker { } }
namespace C1.Win.C1Sizer { internal static class NamespaceMarker { } }
namespace C1.Win.C1Spell { internal static class NamespaceMarker { } }
namespace C1.Util { internal static class NamespaceMarker { } }
namespace C1.Util.Compatible { internal static class NamespaceMarker { } }
namespace C1.Misc { internal static class NamespaceMarker { } }
namespace C1.Win.FlexGrid { internal static class NamespaceMarker { } }
namespace C1.Win.Input { internal static class NamespaceMarker { } }
namespace C1.C1PrintDocument { internal static class NamespaceMarker { } }
namespace C1.C1PrintDocument.Section { internal static class NamespaceMarker { } }
namespace C1.C1PrintDocument.Layout.Row { internal static class NamespaceMarker { } }
namespace C1.Win.C1FlexGrid.Util.Json { internal static class NamespaceMarker { } }
namespace C1.Win.C1Command.Localization { internal static class NamespaceMarker { } }
