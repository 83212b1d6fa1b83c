<%@ Control Language="C#" Inherits="ewmenu" %>
