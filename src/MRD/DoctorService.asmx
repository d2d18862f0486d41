<%@ WebService Language="VB" CodeBehind="DoctorService.asmx.vb" Class="DoctorService" %>
