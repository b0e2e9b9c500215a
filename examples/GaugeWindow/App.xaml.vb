Class App
End Class
