// The lists of this layer derive from CSLA.ReadOnlyCollectionBase; in files that also import
// System.Collections the name would otherwise stand for two types.
global using ReadOnlyCollectionBase = CSLA.ReadOnlyCollectionBase;
