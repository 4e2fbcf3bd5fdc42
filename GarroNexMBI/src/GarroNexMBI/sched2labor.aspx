<%@ Page Language="C#" AutoEventWireup="true" Inherits="GarroNexMBI.sched2labor" %>
