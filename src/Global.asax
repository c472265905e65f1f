<%@ Application Inherits="WebApplicationppppppppp.Global" %>
