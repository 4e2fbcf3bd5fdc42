<%@ Page Language="C#" AutoEventWireup="true" Inherits="GarroNexMBI.cmd" %>
