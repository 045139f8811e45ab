<%@ WebHandler Language="VB" Class="Cylaza.Mediware.CAS.Domain.RelationHandler" %>
