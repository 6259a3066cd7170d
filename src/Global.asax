<%@ Application Inherits="vbExceptionSnippet.Global" %>
