Partial Class FormVALREREL81






End Class
