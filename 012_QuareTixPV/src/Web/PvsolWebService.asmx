<%@ WebService Language="C#" Class="QuareTix.PV.Web.PvsolWebService" %>
