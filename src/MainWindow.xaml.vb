Class MainWindow

End Class
