<%@ Application Language="C#" Inherits="GarroNexMBI.Global" %>
