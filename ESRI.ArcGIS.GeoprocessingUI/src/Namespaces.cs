// ESRI.ArcGIS.GeoprocessingUI.cs names the connection point types (IConnectionPointContainer,
// IConnectionPoint, IEnumConnectionPoints) without a using directive for their namespace.
global using System.Runtime.InteropServices.ComTypes;

// Host-library namespaces that these files import but from which they use no type: a using
// directive needs the namespace to exist, so they are declared here, empty.
namespace ESRI.ArcGIS.CatalogUI { }
namespace ESRI.ArcGIS.esriSystem { }
