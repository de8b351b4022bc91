<%@ WebService Language="C#" Class="DocumentLibrary.K2SpsList, DocumentLibrary" %>
