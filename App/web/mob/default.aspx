<%@ Page AutoEventWireup="false" Inherits="samm_mobile.FormularioMobile" %>
<!DOCTYPE html>
<html><head><title>Inicio móvil</title></head><body><p>Inicio móvil</p></body></html>
