// GARRATO.GarroNex.DAL: several shipped files (and ASP's pages) import this namespace; the names they take from it
// are the BLL's own (RootObjectTypes and the other enums of GARRATO.GarroNex.BLL), so it holds nothing of its own.
namespace GARRATO.GarroNex.DAL
{
}
