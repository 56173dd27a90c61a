<%@ Page %>
<!DOCTYPE html>
<html>
<head><title>Data Integrity Error</title></head>
<body><p>The data for this request could not be read.</p></body>
</html>
